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
		/// Starts as BLUE, so the config is read only after UNDEFINED has been assigned.
		/// </summary>
		private static COLOR color = COLOR.BLUE;
	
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
