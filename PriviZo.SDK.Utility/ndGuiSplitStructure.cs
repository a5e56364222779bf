/*
 * Holds two width/height pairs as four ints and converts them to and from the comma-separated form
 * "w1,h1,w2,h2". GetString writes exactly the format the string constructor parses, so
 * "100,200,300,400" round-trips; ToString gives a labelled form that the constructor cannot read
 * back.
 */
using System;
using System.ComponentModel;
namespace PriviZo.SDK.Utility
{
	/// <summary>
	/// ndGuiSplitStructure 分割窗体，显示窗体的大小坐标值
	/// </summary>
    public struct ndGuiSplitStructure
	{
        private int m_intWidth1;
        private int m_intHeight1;
        private int m_intWidth2;
        private int m_intHeight2;
        public ndGuiSplitStructure(int Width1, int Height1, int Width2, int Height2)
		{
			m_intWidth1=Width1;
			m_intHeight1=Height1;
			m_intWidth2=Width2;
			m_intHeight2=Height2;		
		}
        /// <summary>
        /// Any parse failure, such as null, fewer than four parts or a non-number, sets all four
        /// values to 0; parts after the fourth are ignored.
        /// </summary>
        public ndGuiSplitStructure(string PointString)
		{
			try
			{
				string str=PointString;
				string[] strs=str.Split(new Char [] {','});
				m_intWidth1=int.Parse(strs[0]);
				m_intHeight1=int.Parse(strs[1]);
				m_intWidth2=int.Parse(strs[2]);
				m_intHeight2=int.Parse(strs[3]);
			}
			catch
			{
				m_intWidth1=0;
				m_intHeight1=0;
				m_intWidth2=0;
				m_intHeight2=0;
			}
		}
		/// <summary>
		/// Hidden from property grids so the derived string is not shown as an editable property.
		/// </summary>
		[BrowsableAttribute(false)] 
		public string GetString
		{
			get 
			{
				return (m_intWidth1.ToString()+","+m_intHeight1.ToString()+","+m_intWidth2.ToString()+","+m_intHeight2.ToString());
			}
		}
		public int Width1
		{
			set
			{
				m_intWidth1=value;
			}
			get
			{
				return m_intWidth1;
			}
		}
		public int Height1
		{
			set
			{
				m_intHeight1=value;
			}
			get
			{
				return m_intHeight1;
			}
		}
		public int Width2
		{
			set
			{
				m_intWidth2=value;
			}
			get
			{
				return m_intWidth2;
			}
		}
		public int Height2
		{
			set
			{
				m_intHeight2=value;
			}
			get
			{
				return m_intHeight2;
			}
		}
		public override string ToString()
		{
			// No separators are inserted, giving for example "Width1=1Height1=2Width2=3Height2=4".
			return "Width1="+Width1.ToString()+"Height1="+Height1.ToString()+"Width2="+Width2.ToString()+"Height2="+Height2.ToString();
		}
	}
}
