using System;
using IxneLia.SharedCode2;

namespace IxneLia.SharedCodeCS.Util
{
	public class Options
	{
		public Options()
		{ }
	}

	public class OptionsSample:Options
	{
	
		public enum COLOR { BLUE, RED, UNDEFINED };

		/// <summary>
		/// Starts as UNDEFINED, so the first read takes the config's value (BLUE when it has none).
		/// </summary>
		private static COLOR color = COLOR.UNDEFINED;
	
		public static COLOR Color
		{
			get 
			{ 
				if( color.Equals( COLOR.UNDEFINED ))
					color = (COLOR) Config.getEnumSetting( "Options", "Color", 
						typeof(COLOR), COLOR.BLUE); 
				return color;
			}
			set
			{
				color = value;
				// Each assignment is written to config at once.
				Config.SetSetting( "Options", "Color", color.ToString());
			}
		}		
	}
}
