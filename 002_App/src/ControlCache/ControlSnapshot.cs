/*
 * Reads a Windows Forms control's width, height, colors and font from any thread. Each public
 * getter runs a private reader on the control's thread through Invoke when InvokeRequired, or
 * calls it directly otherwise. The reader stores the value in a field, and the getter then returns
 * that field. Any failed read or Invoke is swallowed, so the getter returns the last value read,
 * or the field's initial value if no read has succeeded yet.
 */
using System.Windows.Forms;
using System.Drawing;

namespace ControlCache
{
	/// <summary>
	/// 获取控件数据
	/// </summary>
	internal class ControlSnapshot
	{
		CacheAction widthReader;
		CacheAction heightReader;
		CacheAction backColorReader;
		CacheAction foreColorReader;
		CacheAction fontReader;
		Control control = null;
		public ControlSnapshot(Control target)
		{
			control = target;
		}
		delegate void CacheAction();
		int width = 0;
		private void ReadWidth()
		{
			try
			{
				width = control.Width;
			}
			catch
			{
			}
		}
		public int GetWidth()
		{
			// The reader delegate is built on the first call and then reused.
			if(widthReader == null)
				widthReader = new CacheAction(ReadWidth);
			try
			{
				if(control.InvokeRequired)
				{
					control.Invoke(widthReader);
				}
				else
					ReadWidth();
			}
			catch
			{
			}
			// If Invoke threw, for example after the control's window is gone, the previous width
			// is returned.
			return width;
		}
		int height =0;
		private void ReadHeight()
		{
			try
			{
				height=control.Height;
			}
			catch
			{
			}
		}
		public int GetHeight()
		{
			if(heightReader == null)
				heightReader = new CacheAction(ReadHeight);
			try
			{
				if(control.InvokeRequired)
				{
					control.Invoke(heightReader);
				}
				else
					ReadHeight();
			}
			catch
			{
			}
			return height;
		}
		/// <summary>
		/// Gray is returned until a read succeeds.
		/// </summary>
		Color backColor = Color.Gray;
		private void ReadBackColor()
		{
			try
			{
				backColor=control.BackColor;
			}
			catch
			{
			}
		}
		public System.Drawing.Color GetBackColor()
		{
			if(backColorReader == null)
				backColorReader = new CacheAction(ReadBackColor);
			try
			{
				if(control.InvokeRequired)
				{
					control.Invoke(backColorReader);
				}
				else
					ReadBackColor();
			}
			catch
			{
			}
			return backColor;
		}
		Color foreColor = Color.White;
		private void ReadForeColor()
		{
			try
			{
				foreColor=control.ForeColor;
			}
			catch
			{
			}
		}
		public System.Drawing.Color GetForeColor()
		{
			if(foreColorReader == null)
				foreColorReader = new CacheAction(ReadForeColor);
			try
			{
				if(control.InvokeRequired)
				{
					try
					{
						control.Invoke(foreColorReader);
					}
					catch
					{
					}
				}
				else
					ReadForeColor();
			}
			catch
			{
			}
			return foreColor;
		}
		Font font = null;
		
		private void ReadFont()
		{
			try
			{
				font=control.Font;
			}
			catch
			{
			}
		}
		public System.Drawing.Font GetFont()
		{
			if(fontReader == null)
				fontReader = new CacheAction(ReadFont);
			try
			{
				if(control.InvokeRequired)
				{
					control.Invoke(fontReader);
				}
				else
					ReadFont();
			}
			catch
			{
			}
			// Stays null until a read succeeds, so callers can get null here.
			return font;
		}
	}

}
