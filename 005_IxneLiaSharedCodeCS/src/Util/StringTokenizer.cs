using System;

namespace IxneLia.SharedCodeCS.Util
{
	/// <summary>
	/// Splits a string into tokens, as Java's StringTokenizer does: every character of delims
	/// separates tokens, and runs of separators give no empty tokens.
	/// </summary>
	public class StringTokenizer
	{
		private string text;
		private string delims;
		private int position = 0;

		public StringTokenizer(string text, string delims)
		{
			this.text = text;
			this.delims = delims;
		}

		/// <summary>
		/// The next token, or null when there is none left.
		/// </summary>
		public string NextToken()
		{
			while (position < text.Length && delims.IndexOf(text[position]) >= 0)
				position++;
			if (position >= text.Length)
				return null;
			int start = position;
			while (position < text.Length && delims.IndexOf(text[position]) < 0)
				position++;
			return text.Substring(start, position - start);
		}
	}
}
