/*
 * A borderless, topmost window that draws an UpdateClient's notice from the client's properties on
 * each paint and reports clicks back to it. It is placed when it is built and starts its close
 * timer when first shown. It closes on the timer's first tick or on a click on the close box. The
 * owning UpdateClient connects ContentClicked and FormClosed to its own events.
 */
using System;
using System.Drawing;
using System.Windows.Forms;

namespace Valvatec.SmartanalysisD.UpdateService.UpdateClient
{
	/// <summary>
	/// The notice an UpdateClient shows: a header band with the title and a close box, the image and
	/// the content text below. A click on the content raises ContentClicked; it closes itself after
	/// the client's ShowDelay.
	/// </summary>
	internal class UpdatePopup : Form
	{
		/// <summary>
		/// Height of the header band, and also the side of the square close box.
		/// </summary>
		private const int HeaderHeight = 20;
		private readonly UpdateClient mClient;
		/// <summary>
		/// A Windows Forms timer, so Tick and the Close it calls run on the UI thread.
		/// </summary>
		private readonly Timer mCloseTimer = new Timer();

		public UpdatePopup(UpdateClient pClient)
		{
			mClient = pClient;
			FormBorderStyle = FormBorderStyle.None;
			ShowInTaskbar = false;
			TopMost = true;
			StartPosition = FormStartPosition.Manual;
			Size = pClient.Size;
			Rectangle area = Screen.PrimaryScreen.WorkingArea;
			// Example: a 1920×1040 working area and the default size of 400×100 put the top-left
			// corner at 1512, 932.
			Location = new Point(area.Right - Width - 8, area.Bottom - Height - 8);
			ContextMenuStrip = pClient.OptionsMenu;
			// The form paints everything itself, double-buffered, and is repainted whole on
			// resize.
			SetStyle(ControlStyles.AllPaintingInWmPaint | ControlStyles.OptimizedDoubleBuffer | ControlStyles.UserPaint | ControlStyles.ResizeRedraw, true);
			// Timer.Interval rejects zero and negative values, so a ShowDelay of 0 or less becomes
			// 1 ms and the popup closes almost at once.
			mCloseTimer.Interval = Math.Max(1, pClient.ShowDelay);
			mCloseTimer.Tick += (pSender, pArgs) => Close();
		}

		public event EventHandler ContentClicked;

		private Rectangle CloseBox
		{
			// A 20×20 square at the right end of the header.
			get { return new Rectangle(Width - HeaderHeight, 0, HeaderHeight, HeaderHeight); }
		}

		protected override void OnShown(EventArgs e)
		{
			base.OnShown(e);
			// The timer starts here rather than in the constructor, so the delay counts from when
			// the window appears.
			mCloseTimer.Start();
		}

		protected override void OnPaint(PaintEventArgs e)
		{
			Rectangle header = new Rectangle(0, 0, Width, HeaderHeight);
			Rectangle body = new Rectangle(0, HeaderHeight, Width, Height - HeaderHeight);
			using (SolidBrush headerBrush = new SolidBrush(mClient.HeaderColor))
			using (System.Drawing.Drawing2D.LinearGradientBrush bodyBrush = new System.Drawing.Drawing2D.LinearGradientBrush(body, mClient.BodyColor, mClient.ContentColor, 90f))
			{
				e.Graphics.FillRectangle(headerBrush, header);
				// The body gradient runs top to bottom (90°), from BodyColor to ContentColor.
				e.Graphics.FillRectangle(bodyBrush, body);
			}
			TextRenderer.DrawText(e.Graphics, "x", Font, CloseBox, SystemColors.ControlText, TextFormatFlags.HorizontalCenter | TextFormatFlags.VerticalCenter);
			int textLeft = 8;
			if (mClient.Image != null)
			{
				e.Graphics.DrawImage(mClient.Image, new Rectangle(mClient.ImagePosition, mClient.ImageSize));
				// Example: an image at X 8 that is 48 pixels wide starts the text at 64; without
				// an image the text starts at 8.
				textLeft = mClient.ImagePosition.X + mClient.ImageSize.Width + 8;
			}
			Padding padding = mClient.TextPadding;
			Rectangle titleArea = new Rectangle(textLeft + padding.Left, HeaderHeight + 4 + padding.Top, Width - textLeft - padding.Horizontal - 8, 20);
			TextRenderer.DrawText(e.Graphics, mClient.TitleText, mClient.TitleFont ?? Font, titleArea, SystemColors.ControlText, TextFormatFlags.Left | TextFormatFlags.EndEllipsis);
			// The content fills the space from just under the 20-pixel title line down to the
			// bottom padding.
			Rectangle contentArea = new Rectangle(titleArea.Left, titleArea.Bottom + 2, titleArea.Width, Height - titleArea.Bottom - 4 - padding.Bottom);
			TextRenderer.DrawText(e.Graphics, mClient.ContentText, mClient.ContentFont ?? Font, contentArea, SystemColors.ControlText, TextFormatFlags.Left | TextFormatFlags.WordBreak);
			ControlPaint.DrawBorder(e.Graphics, ClientRectangle, SystemColors.ControlDark, ButtonBorderStyle.Solid);
		}

		protected override void OnMouseClick(MouseEventArgs e)
		{
			base.OnMouseClick(e);
			if (e.Button != MouseButtons.Left)
			{
				return;
			}
			// This is tested first because the close box lies inside the header band.
			if (CloseBox.Contains(e.Location))
			{
				Close();
			}
			else if (e.Y > HeaderHeight)
			{
				// Clicks in the header outside the close box do nothing.
				ContentClicked?.Invoke(this, EventArgs.Empty);
			}
		}

		protected override void Dispose(bool disposing)
		{
			if (disposing)
			{
				// The timer is created by this form, so it is disposed together with it.
				mCloseTimer.Dispose();
			}
			base.Dispose(disposing);
		}
	}
}
