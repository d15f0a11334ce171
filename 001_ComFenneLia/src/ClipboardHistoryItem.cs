/*
 * Holds one clipboard entry as a payload plus its format name, shows it as a display string, and
 * compares entries so repeats can be spotted. Text formats match by string content; other formats
 * match only by reference.
 */
using System;
using System.Collections.Generic;

namespace Com.FenneLia
{
	[Serializable]
	public class ClipboardHistoryItem
	{
		private const string _fooConst = "constant example";

		public object Data;

		public string DataFormat;
			
		public ClipboardHistoryItem(object data, string dataFormat)
		{
			this.Data = data;
			this.DataFormat = dataFormat;
		}

		override public string ToString()
		{
			if (Data == null)
			{
				return "{empty string}";
			}

			string str = Data.ToString();

			if (str.Length == 0)
			{
				return "{empty string}";
			}

			// Leading whitespace is removed one character at a time, so "  hi" becomes "hi", while
			// "   " ends up empty and shows "{non-visible}".
			if (Char.IsWhiteSpace(str[0]))
			{
				do
				{
					str = str.Remove(0, 1);
				} while (str.Length > 0 && Char.IsWhiteSpace(str[0]));				
			}

			if (str.Length == 0)
			{
				return "{non-visible}";
			}

			// Angle brackets are swapped for single guillemets, so "<b>" displays as "‹b›".
			if (str.Contains("<") || str.Contains(">"))
			{
				char[] charArray = str.ToCharArray();
				for (int i = 0; i < charArray.Length; i++)
				{
					if (charArray[i] == '<')
					{
						charArray[i] = '‹';
					}
					if (charArray[i] == '>')
					{
						charArray[i] = '›';
					}
				}
				str = new String(charArray);
			}

			return str;
		}

		override public bool Equals(object obj)
		{
			if (obj == null || GetType() != obj.GetType() || String.IsNullOrEmpty(DataFormat))
			{
				return false;
			}
			try
			{
				ClipboardHistoryItem item = (ClipboardHistoryItem)obj;

				if (item.DataFormat != DataFormat)
				{
					return false;
				}

				// If Data is null, the ToString calls below throw, and the catch turns that into
				// false.
				if (DataFormat == System.Windows.Forms.DataFormats.UnicodeText)
				{
					return item.Data.ToString() == Data.ToString();
				}
				else if (DataFormat == System.Windows.Forms.DataFormats.Text)
				{
					return item.Data.ToString() == Data.ToString();
				}
			}
			catch (Exception)
			{
				return false;
			}
			return base.Equals(obj);
		}

		override public int GetHashCode()
		{
			return base.GetHashCode();
		}
	}
}
