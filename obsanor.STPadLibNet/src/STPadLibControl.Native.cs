/*
 * Binds a Windows Forms control to a native pad control object. The constructor creates that
 * object with a managed callback and a weak handle to the control. Resizing, painting and
 * left-button mouse input each lock the object, call into it, unlock it in a finally block and
 * then repaint. The release methods detach any library, destroy the object and free both handles,
 * and every handler ignores ObjectDisposedException.
 */
using System;
using System.Drawing;
using System.Drawing.Drawing2D;
using System.Runtime.InteropServices;
using System.Windows.Forms;

namespace obsanor.STPadLibNet
{
	public partial class STPadLibControl
	{
		// pen input kinds of CSTPadCtrl_PenEvent
		private const int PEN_UP = 0;
		private const int PEN_DOWN = 1;
		private const int PEN_MOVE = 2;

		public unsafe STPadLibControl()
		{
			CallbackPtr callback = new CallbackPtr(Callback);

			// A weak handle lets the native object refer back to the control without keeping it
			// alive; its IntPtr becomes the custom parameter of each callback.
			m_gchThis = GCHandle.Alloc(this, GCHandleType.Weak);
			// The native object holds only a function pointer, so this handle keeps the delegate
			// from being collected until ReleaseNativeResources frees it.
			m_gchCallback = GCHandle.Alloc(callback);
			m_pSTPadCtrl = STPadLibDLL.CSTPadCtrl_Create(callback, GCHandle.ToIntPtr(m_gchThis));

			InitializeComponent();
		}

		private void ReleaseManagedResources()
		{
			unsafe
			{
				if (m_pSTPadCtrl != null)
				{
					ControlSetSTPadLib(null);
				}
			}

			ReleaseNativeResources();
		}

		/// <summary>
		/// A second call does nothing, because the pointer is nulled and each handle is freed only
		/// while allocated. The object is destroyed before the callback handle is freed, so the
		/// delegate is still alive for as long as the object can call it.
		/// </summary>
		private unsafe void ReleaseNativeResources()
		{
			if (m_pSTPadCtrl != null)
			{
				STPadLibDLL.CSTPadCtrl_Destroy(m_pSTPadCtrl);
				m_pSTPadCtrl = null;
			}

			if (m_gchThis.IsAllocated)
			{
				m_gchThis.Free();
			}

			if (m_gchCallback.IsAllocated)
			{
				m_gchCallback.Free();
			}
		}

		private unsafe void STPadLibControl_SizeChanged(object sender, System.EventArgs e)
		{
			try
			{
				STPadLibDLL.CSTPadCtrl_Lock(GetSTPadCtrl());

				try
				{
					STPadLibDLL.CSTPadCtrl_WindowPosChanged(GetSTPadCtrl(), this.Width, this.Height, this.Visible, false);
				}
				finally
				{
					STPadLibDLL.CSTPadCtrl_Unlock(GetSTPadCtrl());
				}

				Invalidate();
			}
			catch (ObjectDisposedException)
			{
			}
		}

		// Draws what the control mirrors: its back colour, its border, and the captured strokes as
		// the native control hands them back, in pen colour and pen width.
		private unsafe void STPadLibControl_Paint(object sender, PaintEventArgs e)
		{
			int[] points;
			int nCount;

			try
			{
				STPadLibDLL.CSTPadCtrl_Lock(GetSTPadCtrl());

				try
				{
					// A first call with no buffer gives the point count, and the second fills
					// three ints per point; 5 points need 15 ints. Math.Min keeps the count within
					// what was written.
					nCount = STPadLibDLL.CSTPadCtrl_GetStrokes(GetSTPadCtrl(), null, 0);
					points = new int[3 * nCount];
					nCount = Math.Min(nCount, STPadLibDLL.CSTPadCtrl_GetStrokes(GetSTPadCtrl(), points, nCount));
				}
				finally
				{
					STPadLibDLL.CSTPadCtrl_Unlock(GetSTPadCtrl());
				}

				using (SolidBrush back = new SolidBrush(ControlBackColor))
				using (Pen border = new Pen(ControlRectColor))
				using (Pen pen = new Pen(ControlPenColor, ControlPenWidth))
				{
					e.Graphics.FillRectangle(back, this.ClientRectangle);
					e.Graphics.DrawRectangle(border, 0, 0, this.ClientSize.Width - 1, this.ClientSize.Height - 1);

					pen.StartCap = LineCap.Round;
					pen.EndCap = LineCap.Round;

					// Each segment joins point i-1 to point i and is drawn only if both pressures,
					// at offsets 3i-1 and 3i+2, are above zero; pressures 512, 512, 0 give one
					// segment.
					for (int i = 1; i < nCount; i++)
					{
						// a point of pressure 0 ends a stroke
						if (points[3 * i - 1] > 0 && points[3 * i + 2] > 0)
						{
							e.Graphics.DrawLine(pen, points[3 * i - 3], points[3 * i - 2], points[3 * i], points[3 * i + 1]);
						}
					}
				}
			}
			catch (ObjectDisposedException)
			{
			}
		}

		private unsafe void PenEvent(MouseEventArgs e, int kind)
		{
			try
			{
				STPadLibDLL.CSTPadCtrl_Lock(GetSTPadCtrl());

				try
				{
					STPadLibDLL.CSTPadCtrl_PenEvent(GetSTPadCtrl(), e.X, e.Y, kind);
				}
				finally
				{
					STPadLibDLL.CSTPadCtrl_Unlock(GetSTPadCtrl());
				}

				Invalidate();
			}
			catch (ObjectDisposedException)
			{
			}
		}

		private void STPadLibControl_MouseDown(object sender, MouseEventArgs e)
		{
			if (e.Button == MouseButtons.Left)
			{
				PenEvent(e, PEN_DOWN);
			}
		}

		private void STPadLibControl_MouseMove(object sender, MouseEventArgs e)
		{
			if (e.Button == MouseButtons.Left)
			{
				PenEvent(e, PEN_MOVE);
			}
		}

		private void STPadLibControl_MouseUp(object sender, MouseEventArgs e)
		{
			if (e.Button == MouseButtons.Left)
			{
				PenEvent(e, PEN_UP);
			}
		}
	}
}
