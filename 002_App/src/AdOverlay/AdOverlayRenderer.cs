using System;
using System.Collections.Generic;
using System.Windows.Forms;
using System.Drawing;
using System.Threading;
using GarlaVik.WM.Net;
using BottomSliceStyle;
using BaseBannerStyle;
using Effects;
using App.Rendering;
using LeftSliceStyle;
using RightSliceStyle;
using SlideFromBelowStyle;
using RevealFromTopStyle;
using RevealFromBottomStyle;
using GradientDrawing;
using SlideFromLeftStyle;
using SlideFromRightStyle;
using ControlCache;
using AdModel;
using GarlaVik.WM;

namespace AdOverlay
{
	/// <summary>
	/// 在线图片广告
	/// </summary>
	internal class AdOverlayRenderer
	{
		System.Drawing.Font smallFont;
		System.Drawing.SizeF captionSize;
		System.Drawing.SolidBrush textBrush;
		RenderAction presentAction;
		RenderAction measureAction;
		/// <summary>
		/// Gets the background color.
		/// </summary>
		/// <value>The background color.</value>
		public System.Drawing.Color BackgroundColor(){return controlSnapshot.GetBackColor();}
		/// <summary>
		/// Gets the text color.
		/// </summary>
		/// <value>The text color.</value>
		public System.Drawing.Color TextColor(){return controlSnapshot.GetForeColor();}
		/// <summary>
		/// Gets the text font.
		/// </summary>
		/// <value>The font.</value>
		public System.Drawing.Font TextFont(){return controlSnapshot.GetFont();}
		/// <summary>
		/// Gets the brush .
		/// </summary>
		/// <value>The brush.</value>
		public System.Drawing.SolidBrush TextBrush()
		{
			// The brush is rebuilt whenever the control's text color differs from it, so color
			// changes show up on the next frame.
			if(textBrush == null)
				textBrush = new System.Drawing.SolidBrush(TextColor());
			else
			{
				System.Drawing.Color color=TextColor();
				if(color!=textBrush.Color)	//重新建立
					textBrush = new System.Drawing.SolidBrush(color);
			}
			return textBrush;
		}
		/// <summary>
		/// 建立缓冲区图片
		/// </summary>
		/// <value>The image.</value>
		public System.Drawing.Image BackBuffer()
		{
			int cx,h;
			cx = controlSnapshot.GetWidth();
			h = controlSnapshot.GetHeight();
			// Both buffers are reallocated when the control's size changes, so drawing always
			// matches the current width and height.
			if(backBuffer == null)
				backBuffer = new System.Drawing.Bitmap(cx,h);
			else
			{
				if(backBuffer.Width != cx || backBuffer.Height != h)
					backBuffer = new System.Drawing.Bitmap(cx,h);
			}
			return backBuffer;
		}
		/// <summary>
		/// 扩展缓冲区图片
		/// </summary>
		/// <value>The image.</value>
		public System.Drawing.Image OverlayBuffer()
		{
			int cx,h;
			cx = controlSnapshot.GetWidth();
			h = controlSnapshot.GetHeight();
			if(overlayBuffer == null)
				overlayBuffer = new System.Drawing.Bitmap(cx,h);
			else
			{
				if(overlayBuffer.Width != cx || overlayBuffer.Height != h)
					overlayBuffer = new System.Drawing.Bitmap(cx,h);
			}
			return overlayBuffer;
		}
		private delegate void RenderAction();
		private void PaintDisplayImage()
		{
			if(displayImage != null)
				using(System.Drawing.Graphics g = hostControl.CreateGraphics())
				{
					g.DrawImage(displayImage,0,0);
				}
		}
		private void PresentDisplayImage()
		{
			if(presentAction == null)
				presentAction = new RenderAction(PaintDisplayImage);
			// CreateGraphics and drawing go through the control's thread when called from the
			// worker. Invoke blocks the worker until the frame is painted.
			if(hostControl.InvokeRequired)
			{
				hostControl.Invoke(presentAction);
			}
			else
				PaintDisplayImage();
		}
		/// <summary>
		/// 计算绘图图面
		/// </summary>
		private void MeasureCaption()
		{
			using(System.Drawing.Graphics g = hostControl.CreateGraphics())
			{
				captionSize = g.MeasureString(adContent.Caption,TextFont());
			}
		}
		private void UpdateCaptionSize()
		{
			if(measureAction == null)
				measureAction = new RenderAction(MeasureCaption);
			// Measurement uses the control's own Graphics, so it runs on the control's thread as
			// well.
			if(hostControl.InvokeRequired)
			{
				hostControl.Invoke(measureAction);
			}
			else
				MeasureCaption();
		}
		/// <summary>
		/// Gets the width.
		/// </summary>
		/// <value>The width.</value>
		int ControlWidth(){return controlSnapshot.GetWidth();}
		/// <summary>
		/// Gets the height.
		/// </summary>
		/// <value>The height.</value>
		int ControlHeight(){return controlSnapshot.GetHeight();}
		public RenderState currentState = RenderState.Complete;
		public bool isRunning = false;
		/// <summary>
		/// 广告数据对象
		/// </summary>
		public AdContent adContent = null;
		/// <summary>
		/// 帧间隔（毫秒）
		/// </summary>
		public int FrameDelay = 150;
		public System.Drawing.Color HighlightColor = System.Drawing.Color.LightBlue;
		System.Windows.Forms.Control hostControl=null;
		string lastHeadline = string.Empty;
		/// <summary>
		/// 图片边缘大小（像素）
		/// </summary>
		public int Padding = 3;
		/// <summary>
		/// 缓冲区图片
		/// </summary>
		System.Drawing.Image backBuffer=null;
		/// <summary>
		/// 扩展缓冲区图片
		/// </summary>
		System.Drawing.Image overlayBuffer=null;
		/// <summary>
		/// 内容输出图片
		/// </summary>
		public System.Drawing.Image displayImage=null;
		List<IAdEffect> effects = new List<IAdEffect>();
		
		ControlSnapshot controlSnapshot=null;
		Random random = new Random();
		TextLayout textLayout = new TextLayout();
		BaseBannerRenderer switchEffect = new BaseBannerRenderer();
		/// <summary>
		/// Initializes a new instance of the <see cref="AdOverlayRenderer"/> class.
		/// </summary>
		public AdOverlayRenderer(Control control)
		{
			// The constructor starts the worker thread, so the host control must exist and be
			// usable from here on.
			if(control==null)
				throw new NullReferenceException(StringResources.GetString(5042));
			hostControl = control;
			textBrush = new System.Drawing.SolidBrush(control.ForeColor);
			smallFont = new System.Drawing.Font(control.Font.Name, 9, System.Drawing.FontStyle.Regular);
			controlSnapshot = new ControlSnapshot(control);
			effects.Add(new BaseBannerRenderer());
			effects.Add(new BottomSliceRenderer());
			effects.Add(new AlphaFadeEffect());
			effects.Add(new RightSliceRenderer());
			effects.Add(new LeftSliceRenderer());
			effects.Add(new SlideFromBelowRenderer());
			effects.Add(new RevealFromTopRenderer());
			effects.Add(new RevealFromBottomRenderer());
			effects.Add(new SlideFromLeftRenderer());
			effects.Add(new SlideFromRightRenderer());
			// A background thread does not keep the process alive after the forms close.
			StartThread();


		}

        /// <summary>
		/// Refreshes the displayed ad.
		/// </summary>
		public void RefreshAd()
		{
			if(currentState == RenderState.Complete)
				DrawStatic(true);
		}

		/// <summary>
		/// Shows this instance.
		/// </summary>
		public void RedrawAd()
		{
			if(currentState == RenderState.Complete)
				DrawStatic(true);
		}
		/// <summary>
		/// 启动内部线程
		/// </summary>
		private void StartThread()//内部线程
		{
			System.Threading.Thread thread = new Thread(RunService);
			isRunning = true;
			thread.IsBackground=true;
			thread.Start();
		}
		/// <summary>
		/// A host that closes takes its control's window with it, and the Invoke of a frame under
		/// way then throws, under Mono wrapped when the call failed on the control's thread: that
		/// frame is dropped, and the loop goes on until it is stopped.
		/// </summary>
		private void RunService()
		{
			while(isRunning)
			{
				try
				{
					RunLoop();
				}
				catch(Exception e) when (e is InvalidOperationException || e.InnerException is InvalidOperationException)
				{
					Thread.Sleep(FrameDelay);
				}
			}
		}
		/// <summary>
		/// 线程执行入口
		/// </summary>
		private void RunLoop()//内部线程
		{
			// Rendering runs only while content is set. Each state handler may block for many
			// frames before returning to this loop.
			while(isRunning)
			{
				if(adContent != null)
				{
					switch(currentState)
					{
						case RenderState.Start:
							PlayTransition();
							break;
						case RenderState.Complete:
							// In the Complete state this redraws only when the headline has
							// changed since the last draw.
							ShowStatic();
							break;
						case RenderState.Loading:
							PlayLoading();
							break;
						case RenderState.Scrolling:
							// A long caption scrolls again from here after each switch effect, so
							// the stack does not grow from one pass to the next.
							ScrollCaption(captionSize.Width);
							break;
					}
				}
				Thread.Sleep(FrameDelay);
			}
		}
		private void PlayTransition()
		{
			if(adContent == null)
				return;
			int step =0;
			float width =100;
			bool captionOverflows=false;
			#region 比较文字长度
			// Scrolling is only considered when the caption is non-empty.
			// The caption overflows when its width plus a square as wide as the control's height
			// is wider than the control. For example, height 40, width 300 and caption 280 give
			// 320 > 300, so the caption scrolls.
			if(!adContent.IsCaptionEmpty() && adContent.Caption !=null && adContent.Caption.Length>0)
			{
				UpdateCaptionSize();
				if(ControlHeight() + captionSize.Width > ControlWidth())
				{
					width = captionSize.Width;
					captionOverflows =true;
				}
			}
			#endregion
			//生成图片
			int count=effects.Count;
			if(count > 0)
			{
				try
				{
					// Picks one effect at random for each transition. With ten effects registered,
					// Next() % 10 gives an index from 0 to 9.
					IAdEffect effect = effects[random.Next() % count];
					using(System.Drawing.Graphics g = System.Drawing.Graphics.FromImage(BackBuffer()))
					{
						FillBackground(g);
						effect.DrawBanner(Padding, adContent, new System.Drawing.Rectangle(0,0,backBuffer.Width , backBuffer.Height), g, TextFont(), smallFont, TextBrush());
					}
                    //替换则淡出
					while(step <10 && isRunning && currentState == RenderState.Start)
					{
						try
						{
							using(System.Drawing.Graphics g = System.Drawing.Graphics.FromImage(OverlayBuffer()))
							{
								// The effect renders over a gradient running the opposite way to
								// the back buffer's background.
								FillReversedBackground(g);
								effect.Render(step, 10, backBuffer , g);
							}
							displayImage = overlayBuffer;
							#region 显示
							if(displayImage != null)
								PresentDisplayImage();
							#endregion
						}
						catch
						{
						}
						step++;
						System.Threading.Thread.Sleep(FrameDelay);
					}
				}
				catch
				{
				}
			}
			// A click during the transition sets Loading, which plays next instead of being overwritten.
			if(currentState == RenderState.Loading)
				return;
			//不需要滚动其他进行图片盖像
			if(captionOverflows)
			{
				currentState = RenderState.Scrolling;
				ScrollCaption(width);
			}
			else
			{
				currentState = RenderState.Complete;
				DrawStatic(true);
			}
		}
		private void PlayLoading()
		{
			if(adContent == null)
				return;
			int height = ControlHeight();
			UpdateCaptionSize();
			// Centres the caption vertically. For example, height 40 and caption height 16 give y
			// = 20 - 8 = 12.
			int y = height/2 - Convert.ToInt32(captionSize.Height)/2;
			int step=0;
			// Animates until something outside changes the state. Afterwards it moves to Start so
			// the transition plays next.
			while(currentState ==  RenderState.Loading && isRunning)
			{
				using(System.Drawing.Graphics g = System.Drawing.Graphics.FromImage(BackBuffer()))
				{
					FillBackground(g);
					int x = textLayout.DrawBusyMark(g ,step, Padding , height);
					g.DrawString(StringResources.GetString(5060)+adContent.Caption,TextFont(),TextBrush(),x,y);
					step++;
				}
				displayImage = backBuffer;
				if(displayImage != null)
					PresentDisplayImage();
				System.Threading.Thread.Sleep(FrameDelay);
			}
			currentState = RenderState.Start;
		}
		private void ShowStatic()
		{
			DrawStatic(false);
		}
		/// <summary>
		/// 
		/// </summary>
		/// <param name="force">显示终止</param>
		private void DrawStatic(bool force)
		{
			// The ad is read once, so a new one set from the other thread meanwhile is drawn next time.
			AdContent adContent = this.adContent;
			if(adContent == null)
				return;
			// Skips redrawing when the headline has not changed, unless forced.
			if(!force && lastHeadline == adContent.Headline)
				return;
			System.Drawing.Image image = OverlayBuffer();
			using(System.Drawing.Graphics g = System.Drawing.Graphics.FromImage(image))
			{
				FillBackground(g);
				int height = ControlHeight();
				int width = ControlWidth();
				if(adContent.IsCaptionEmpty())
				{
					if(adContent.LoadPrimaryImage() != null)
						g.DrawImage(adContent.LoadPrimaryImage(),0,0,new System.Drawing.Rectangle(0,0,adContent.LoadPrimaryImage().Width,adContent.LoadPrimaryImage().Height), System.Drawing.GraphicsUnit.Pixel);
					else
					{
						float x = Padding;
						if(adContent.LoadFallbackImage() !=null)
						{
							// The fallback image fills a square inset by Padding on every side,
							// and the caption starts to its right. For example, height 40 and
							// Padding 3 give a 34×34 image at (3,3) and text at x = 3 + 40 = 43.
							int size = image.Height-Padding*2;
							x += image.Height;
							g.DrawImage(adContent.LoadFallbackImage(),new System.Drawing.Rectangle(this.Padding,this.Padding,size,size),new System.Drawing.Rectangle(0,0,adContent.LoadFallbackImage().Width,adContent.LoadFallbackImage().Height), System.Drawing.GraphicsUnit.Pixel);
						}
						System.Drawing.SizeF s = g.MeasureString(adContent.Caption,TextFont());
						g.DrawString( adContent.Caption ,TextFont(),TextBrush(),x,Padding);
						int y=0;
						System.Drawing.SizeF s2 = g.MeasureString(AdManager.NetworkName,smallFont);
						#region 如果区域足够则显示公司名
						// The small-font line is drawn only when it fits below the caption with
						// Padding three times over. For example, 40 - 16 - 9 = 15 > 12 places it
						// right-aligned at y = 40 - 3 - 12 = 25.
						if(height - Convert.ToInt32(s.Height) - Padding*3 >s2.Height)
						{
							y = height-Padding;
							y -= Convert.ToInt32(s2.Height);
							g.DrawString(AdManager.NetworkName,smallFont,TextBrush(),width-Padding-s2.Width,y);
						}	
						#endregion					
					}
				}
				else
				{
					float x = Padding;
					if(adContent.LoadFallbackImage() !=null)
					{
						int size = image.Height-Padding*2;
						x += image.Height;
						g.DrawImage(adContent.LoadFallbackImage(),new System.Drawing.Rectangle(this.Padding,this.Padding,size,size),new System.Drawing.Rectangle(0,0,adContent.LoadFallbackImage().Width,adContent.LoadFallbackImage().Height), System.Drawing.GraphicsUnit.Pixel);
					}
					System.Drawing.SizeF s = g.MeasureString(adContent.Caption,TextFont());
					g.DrawString( adContent.Caption ,TextFont(),TextBrush(),x,Padding);
					System.Drawing.SizeF s2 = g.MeasureString( AdManager.NetworkName ,smallFont);
					int y=0;
					#region 如果区域足够则显示公司名
					if(height - Convert.ToInt32(s.Height) - Padding*3 >s2.Height)
					{
						y = height-Padding;
						y -= Convert.ToInt32(s2.Height);
						g.DrawString( AdManager.NetworkName ,smallFont , TextBrush(),width-Padding-s2.Width,y);
					}	
					#endregion
				}

			}
			displayImage = image;
			PresentDisplayImage();
			// Remembering the headline lets later non-forced calls skip identical redraws.
			lastHeadline = adContent.Headline;
		}



		/// <summary>
		/// 显示标题
		/// </summary>
		/// <param name="textWidth">宽度</param>
		private void ScrollCaption(float textWidth)
		{
			try
			{
				if(adContent == null)
					return;
				int controlWidth = ControlWidth();
				int controlHeight = ControlHeight();
				// The caption is drawn once into a strip exactly textWidth wide, then slid left 5
				// px per frame.
				using(System.Drawing.Bitmap bmp = new System.Drawing.Bitmap(System.Convert.ToInt32(textWidth),controlHeight))
				{
					using(System.Drawing.Graphics g = System.Drawing.Graphics.FromImage(bmp))
					{
						FillBackgroundArea( g , bmp.Width , bmp.Height);		//背景
						g.DrawString(adContent.Caption , TextFont() , TextBrush() ,0.0f, Padding);
					}
					int x=0;
					// The strip is placed at x = control height, just right of the icon square.
					// The number of frames is about textWidth / 5 + 1. For example, a 280 px
					// caption takes 57 frames, about 8.5 s at 150 ms.
					while(currentState == RenderState.Scrolling && isRunning &&x<= bmp.Width)
					{
						using(System.Drawing.Graphics g2 = System.Drawing.Graphics.FromImage(OverlayBuffer()))
						{
							FillBackground(g2);
							int iconSize = OverlayBuffer().Height-Padding*2;
							if(adContent.LoadFallbackImage() != null)
								g2.DrawImage(adContent.LoadFallbackImage(),new System.Drawing.Rectangle(Padding,Padding,iconSize,iconSize),new System.Drawing.Rectangle(0,0,adContent.LoadFallbackImage().Width,adContent.LoadFallbackImage().Height), System.Drawing.GraphicsUnit.Pixel);
							g2.DrawImage(bmp,controlHeight,0,new System.Drawing.Rectangle(x,0,bmp.Width-x,bmp.Height),System.Drawing.GraphicsUnit.Pixel);
							x+=5;
							System.Drawing.SizeF s = g2.MeasureString(adContent.Caption,TextFont());
							int y=0;
							System.Drawing.SizeF s2 = g2.MeasureString(AdManager.NetworkName,smallFont);
							#region 如果区域足够则显示公司名
							if(controlHeight - Convert.ToInt32(s.Height) - Padding*3 >s2.Height)
							{
								y = controlHeight-Padding;
								y -= Convert.ToInt32(s2.Height);
								g2.DrawString( AdManager.NetworkName ,smallFont , TextBrush(),controlWidth-Padding-s2.Width,y);
							}	
							#endregion
						}
						displayImage = overlayBuffer;
						#region 显示
						if(displayImage != null)
							PresentDisplayImage();
						#endregion
						System.Threading.Thread.Sleep(FrameDelay);
					}
				}
				// Start or Loading set from outside means new content has arrived, so the cycle
				// ends here, as it does once the renderer is stopped.
				if(currentState == RenderState.Start  || currentState == RenderState.Loading || !isRunning)//被中断则退出
					return;
				// After a full scroll, the switch effect plays, and then the loop scrolls again until
				// interrupted.
				currentState = RenderState.Switching;
				SwitchEffect();
			}
			catch
			{
				// Any failure restarts with a fresh transition instead of stopping the thread.
				currentState = RenderState.Start;
			}
		}

		/// <summary>
		/// 一边替换一边移动
		/// </summary>
		private void SwitchEffect()
		{
			try
			{
				if(adContent == null)
					return;
				try
				{
					using(System.Drawing.Graphics g = System.Drawing.Graphics.FromImage(BackBuffer()))
					{
						FillBackground(g);
						switchEffect.DrawBanner(Padding, adContent, new System.Drawing.Rectangle(0,0,backBuffer.Width , backBuffer.Height), g, TextFont(), smallFont, TextBrush());
					}
					int step = 0;
					while(step <10 && isRunning && currentState == RenderState.Switching)
					{
						try
						{
							using(System.Drawing.Graphics g = System.Drawing.Graphics.FromImage(OverlayBuffer()))
							{
								FillReversedBackground(g);
								switchEffect.Render(step, 10, backBuffer , g);
							}
							displayImage = overlayBuffer;
							#region 显示
							if(displayImage != null)
								PresentDisplayImage();
							#endregion
						}
						catch
						{
						}
						step++;
						System.Threading.Thread.Sleep(FrameDelay);
					}
				}
				catch
				{
				}
				// Only an uninterrupted switch continues into another scroll, which the loop plays.
				if(!(currentState == RenderState.Start  || currentState == RenderState.Loading)) //如果没有中断则继续
				{
					currentState = RenderState.Scrolling;
				}
			}
			catch
			{
				currentState = RenderState.Start;
			}
		}


		#region 颜色过渡
		/// <summary>
		/// 背景
		/// </summary>
		/// <param name="g"></param>
		private void FillBackground(System.Drawing.Graphics g)
		{
			System.Drawing.Color startColor = BackgroundColor();
			System.Drawing.Color endColor = System.Drawing.Color.LightBlue;
			// If the back color is already LightBlue, Gray is used as the other end so the
			// gradient stays visible.
			if(startColor == endColor)
				endColor = System.Drawing.Color.Gray;
			try
			{
				GradientFiller.FillGradient(g ,new System.Drawing.Rectangle(0,0,ControlWidth(),ControlHeight()), startColor, endColor, GradientFiller.GradientMode.Vertical);
			}
			catch
			{
				// If the gradient fails, a flat fill with the back color is used instead.
				g.Clear(BackgroundColor());
			}
		}
		/// <summary>
		/// 背景
		/// </summary>
		/// <param name="g"></param>
		private void FillBackgroundArea(System.Drawing.Graphics g , int w , int h)
		{
			System.Drawing.Color startColor = BackgroundColor();
			System.Drawing.Color endColor = System.Drawing.Color.LightBlue;
			if(startColor == endColor)
				endColor = System.Drawing.Color.Gray;
			try
			{
				// Same gradient as FillBackground, but sized to an arbitrary bitmap rather than
				// the control.
				GradientFiller.FillGradient(g ,new System.Drawing.Rectangle(0,0,w ,h), startColor, endColor, GradientFiller.GradientMode.Vertical);
			}
			catch
			{
				g.Clear(BackgroundColor());
			}
		}

		/// <summary>
		/// 背景
		/// </summary>
		/// <param name="g"></param>
		private void FillReversedBackground(System.Drawing.Graphics g)
		{
			System.Drawing.Color endColor = System.Drawing.Color.LightBlue;
			System.Drawing.Color startColor = BackgroundColor();
			if(startColor == endColor)
				startColor = System.Drawing.Color.Gray;
			try
			{
				// The colors are swapped compared with FillBackground, giving the gradient the
				// opposite direction.
				GradientFiller.FillGradient(g ,new System.Drawing.Rectangle(0,0,ControlWidth(),ControlHeight()), endColor, startColor, GradientFiller.GradientMode.Vertical);
			}
			catch
			{
				g.Clear(BackgroundColor());
			}
		}
		#endregion
	}
}
