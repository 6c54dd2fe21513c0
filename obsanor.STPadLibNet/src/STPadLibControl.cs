/*
 * Wraps a signature-pad library object and a native control object behind a Windows Forms
 * UserControl. Most public members forward to an STPadLib instance obtained through GetSTPadLib,
 * which creates and owns one on first use unless ControlSetSTPadLib has attached one. Members that
 * change what the control itself shows go to the native object from GetSTPadCtrl instead. Those
 * calls run between CSTPadCtrl_Lock and CSTPadCtrl_Unlock, turn a negative result into an
 * exception through CreateException, and invalidate the control on success. The five events of the
 * attached library are re-raised with this control as sender, and four library settings are cached
 * in fields so they can be set before any library exists and carried into one later.
 */
using System;
using System.Runtime.CompilerServices;
using System.Runtime.InteropServices;
using System.ComponentModel;
using System.Drawing;
using System.Drawing.Imaging;
using System.Windows.Forms;
using System.Security.Cryptography.X509Certificates;
using System.Security.Cryptography;
using System.Runtime.ExceptionServices;

namespace obsanor.STPadLibNet
{
	public partial class STPadLibControl : System.Windows.Forms.UserControl
	{
		private System.ComponentModel.Container m_Components = null;

		/// <summary>
		/// Disposal branches on disposing. An explicit Dispose releases managed resources, while a
		/// finalizer-path call releases only native ones. In both cases base.Dispose runs in a
		/// finally block with the matching flag, so the UserControl base cleanup still happens if
		/// the release step throws.
		/// </summary>
		[System.Runtime.ExceptionServices.HandleProcessCorruptedStateExceptions]
		protected override void Dispose([MarshalAs(UnmanagedType.U1)] bool disposing)
		{
			if (disposing)
			{
				try
				{
					ReleaseManagedResources();
				}
				finally
				{
					base.Dispose(true);
				}
			}
			else
			{
				try
				{
					ReleaseNativeResources();
				}
				finally
				{
					base.Dispose(false);
				}
			}
		}

		/// <summary>
		/// Sets font-based autoscaling and subscribes the control's own size, visibility, paint and
		/// mouse handlers. Layout is suspended during this and resumed with false, so no layout
		/// pass is forced at that point.
		/// </summary>
		private void InitializeComponent()
		{
			this.SuspendLayout();
			// 
			// STPadLibControl
			// 
			this.AutoScaleDimensions = new System.Drawing.SizeF(6F, 13F);
			this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
			this.Name = "STPadLibControl";
			this.SizeChanged += new System.EventHandler(this.STPadLibControl_SizeChanged);
			this.VisibleChanged += new System.EventHandler(this.STPadLibControl_VisibleChanged);
			this.Paint += new System.Windows.Forms.PaintEventHandler(this.STPadLibControl_Paint);
			this.MouseDown += new System.Windows.Forms.MouseEventHandler(this.STPadLibControl_MouseDown);
			this.MouseMove += new System.Windows.Forms.MouseEventHandler(this.STPadLibControl_MouseMove);
			this.MouseUp += new System.Windows.Forms.MouseEventHandler(this.STPadLibControl_MouseUp);
			this.ResumeLayout(false);
		}

		/// <summary>
		/// Pointer to the native control object. GetSTPadCtrl throws ObjectDisposedException while
		/// it is null, and every lock-bracketed member fetches it through GetSTPadCtrl, so a null
		/// here makes those members throw instead of dereferencing it.
		/// </summary>
		unsafe CSTPadCtrl *m_pSTPadCtrl = null;
		/// <summary>
		/// The currently attached library. It stays null until ControlSetSTPadLib attaches one or
		/// GetSTPadLib creates one. Several members copy it into a local and test that copy, so the
		/// value tested for null is the same one that is used.
		/// </summary>
		STPadLib m_STPadLib = null;
		System.Runtime.InteropServices.GCHandle m_gchCallback;
		System.Runtime.InteropServices.GCHandle m_gchThis;
		/// <summary>
		/// Cached copies of four library settings. The matching properties write here as well as to
		/// an attached library, and GetSTPadLib seeds a newly created library from them.
		/// ControlSetSTPadLib overwrites them with the values of a library being attached, so they
		/// keep the last known setting even while no library is attached.
		/// </summary>
		string m_ControlAppName = null;
		bool m_DeviceLedDefaultFlag = false;
		int m_DisplayScrollSpeed = 0;
		int m_DisplayRotation = 0;
		/// <summary>
		/// True only when the attached library was created by GetSTPadLib. ControlSetSTPadLib
		/// clears it whenever it attaches something. When the flag is set at replacement time, the
		/// old library is unlinked from the native control and disposed; a library passed in by the
		/// caller is only detached.
		/// </summary>
		bool m_bIsSTPadLibOwner = false;

		/// <summary>
		/// Called as soon as a device is disconnected through an external event.
		/// </summary>
		[Category("STPadLibControl"), Description("Called as soon as a device is disconnected through an external event.")]
		public event DeviceDisconnectedEventHandler DeviceDisconnected;

		/// <summary>
		/// Called as soon as the user lifts the pen off a hotspot.
		/// </summary>
		[Category("STPadLibControl"), Description("Called as soon as the user lifts the pen off a hotspot.")]
		public event SensorHotSpotPressedEventHandler SensorHotSpotPressed;

		/// <summary>
		/// Called as soon as the timer started with SensorStartTimer() has expired.
		/// </summary>
		[Category("STPadLibControl"), Description("Called as soon as the timer started with SensorStartTimer() has expired.")]
		public event SensorTimeoutOccuredEventHandler SensorTimeoutOccured;

		/// <summary>
		/// Called as soon as the scroll position of the display contents has changed.
		/// </summary>
		[Category("STPadLibControl"), Description("Called as soon as the scroll position of the display contents has changed.")]
		public event DisplayScrollPosChangedEventHandler DisplayScrollPosChanged;

		/// <summary>
		/// Called when signature data is received from the pad.
		/// </summary>
		[Category("STPadLibControl"), Description("Called when signature data is received from the pad.")]
		public event SignatureDataReceivedEventHandler SignatureDataReceived;

		/// <summary>
		/// Switches the control to another library instance, or to none when passed null; passing
		/// the instance already attached does nothing. The old library is unsubscribed from the
		/// five forwarded events before the new one is subscribed, so its events stop reaching this
		/// control's subscribers. Example: after GetSTPadLib created library A, calling this with B
		/// disposes A, attaches B and leaves the owner flag false, so a later swap does not dispose
		/// B.
		/// </summary>
		public unsafe void ControlSetSTPadLib(STPadLib stPadLib)
		{
			STPadLib padLib = m_STPadLib;

			if(padLib != stPadLib)
			{
				// detach from event handlers
				if (padLib != null)
				{
					m_STPadLib.DeviceDisconnected -= new DeviceDisconnectedEventHandler(this.STPadLibControl_DeviceDisconnected);
					m_STPadLib.SensorHotSpotPressed -= new SensorHotSpotPressedEventHandler(this.STPadLibControl_SensorHotSpotPressed);
					m_STPadLib.SensorTimeoutOccured -= new SensorTimeoutOccuredEventHandler(this.STPadLibControl_SensorTimeoutOccured);
					m_STPadLib.DisplayScrollPosChanged -= new DisplayScrollPosChangedEventHandler(this.STPadLibControl_DisplayScrollPosChanged);
					m_STPadLib.SignatureDataReceived -= new SignatureDataReceivedEventHandler(this.STPadLibControl_SignatureDataReceived);

					// Clears the library's back-reference to the native control before the
					// owned-library branch may dispose it.
					m_STPadLib.SetSTPadCtrlObject(null);

					if (m_bIsSTPadLibOwner)
					{
						STPadLibDLL.CSTPadCtrl_SetSTPadLib(GetSTPadCtrl(), IntPtr.Zero);
						m_STPadLib.DisposeInternal();
					}
				}

				// attach to event handlers
				m_STPadLib = stPadLib;
				// Reset here so that any attached library counts as borrowed. GetSTPadLib sets the
				// flag back to true only after this method returns, so that order has to be kept.
				m_bIsSTPadLibOwner = false;

				if(stPadLib != null)
				{
					m_STPadLib.DeviceDisconnected += new DeviceDisconnectedEventHandler(this.STPadLibControl_DeviceDisconnected);
					m_STPadLib.SensorHotSpotPressed += new SensorHotSpotPressedEventHandler(this.STPadLibControl_SensorHotSpotPressed);
					m_STPadLib.SensorTimeoutOccured += new SensorTimeoutOccuredEventHandler(this.STPadLibControl_SensorTimeoutOccured);
					m_STPadLib.DisplayScrollPosChanged += new DisplayScrollPosChangedEventHandler(this.STPadLibControl_DisplayScrollPosChanged);
					m_STPadLib.SignatureDataReceived += new SignatureDataReceivedEventHandler(this.STPadLibControl_SignatureDataReceived);

					// Pulls the new library's current settings into the cache. The control's
					// properties then keep reporting them after a detach, and a later self-created
					// library starts from them.
					m_ControlAppName = m_STPadLib.ControlAppName;
					m_DeviceLedDefaultFlag = m_STPadLib.DeviceLedDefaultFlag;
					m_DisplayScrollSpeed = m_STPadLib.DisplayScrollSpeed;
					m_DisplayRotation = m_STPadLib.DisplayRotation;

					// The native control receives the library pointer first, then the library
					// receives the native control. The null branch below clears only the native
					// side, because there is no library to update.
					STPadLibDLL.CSTPadCtrl_SetSTPadLib(GetSTPadCtrl(), m_STPadLib.GetPointer());
					m_STPadLib.SetSTPadCtrlObject(GetSTPadCtrl());
				}
				else
				{
					STPadLibDLL.CSTPadCtrl_SetSTPadLib(GetSTPadCtrl(), IntPtr.Zero);
				}
			}
		}

		//-----------------------------------------------------------------
		// Service-methods
		//-----------------------------------------------------------------

		// STPadLibControlM::ControlSetLogDirectory
		public void ControlSetLogDirectory(string path)
		{
			// Like every forwarding member, this goes through GetSTPadLib. Calling it with no
			// library attached therefore creates one, which the control then owns.
			GetSTPadLib().ControlSetLogDirectory(path);
		}

		// STPadLibControlM::ControlErase
		public unsafe void ControlErase()
		{
			// Native calls on the control object are made between Lock and Unlock. Unlock runs
			// before the result check, so the lock is already released when CreateException builds
			// the exception for a negative result.
			STPadLibDLL.CSTPadCtrl_Lock(GetSTPadCtrl());

			int nRet = STPadLibDLL.CSTPadCtrl_Erase(GetSTPadCtrl());

			STPadLibDLL.CSTPadCtrl_Unlock(GetSTPadCtrl());

			if (nRet < 0)
			{
				throw GetSTPadLib().CreateException(nRet);
			}

			// Repaints only after a successful erase; a negative result has already thrown.
			Invalidate();
		}

		//-----------------------------------------------------------------
		/// <summary>
		/// The name of the application that uses this control
		/// </summary>
		[Category("STPadLibControl"), Description("The name of the application that uses this control")]
		public string ControlAppName
		{
			// Prefers the attached library's value and falls back to the cached field when none is
			// attached. Unlike the forwarding members, this getter never creates a library.
			get
			{
				STPadLib stPadLib = m_STPadLib;

				if (stPadLib != null)
				{
					return stPadLib.ControlAppName;
				}

				return m_ControlAppName;
			}

			set
			{
				// The value is always cached and then pushed to the library if one is attached. A
				// value set early therefore survives into a library created later by GetSTPadLib.
				m_ControlAppName = value;

				STPadLib stPadLib = m_STPadLib;

				if (stPadLib != null)
				{
					stPadLib.ControlAppName = value;
				}
			}
		}

		//-----------------------------------------------------------------
		/// <summary>
		/// The version number of this control
		/// </summary>
		[Browsable(false)]
		public string ControlVersion
		{
			get
			{
				// Reading the version creates the library if none is attached yet.
				return GetSTPadLib().ControlVersion;
			}
		}

		//-----------------------------------------------------------------
		/// <summary>
		/// The background colour
		/// </summary>
		[Category("STPadLibControl"), Description("The background colour")]
		public unsafe System.Drawing.Color ControlBackColor
		{
			get
			{
				try
				{
					// The native option is a 32-bit value with red in the low byte, green in the
					// next and blue in the third. Each cast keeps one byte, and FromArgb with
					// three arguments gives an opaque colour. Example: 0x00FF8000 yields red 0x00,
					// green 0x80 and blue 0xFF.
					uint clValue = STPadLibDLL.CSTPadCtrl_GetCtrlOption_BackColor(GetSTPadCtrl());

					return System.Drawing.Color.FromArgb(
						(byte)clValue,
						(byte)(clValue >> 8),
						(byte)(clValue >> 16));
				}
				catch (ObjectDisposedException)
				{
					// GetSTPadCtrl throws ObjectDisposedException when the native pointer is null.
					// Of the colour getters, only this one returns white in that case instead of
					// letting the exception out. This also covers the BackColor override, which
					// reads through here.
					return System.Drawing.Color.White;
				}
			}

			set
			{
				STPadLibDLL.CSTPadCtrl_Lock(GetSTPadCtrl());

				// The colour is converted back with STPadLib.ToColorRef and written under the
				// native lock. The control is then invalidated so the new colour is painted.
				STPadLibDLL.CSTPadCtrl_SetCtrlOption_BackColor(GetSTPadCtrl(), STPadLib.ToColorRef(value));

				STPadLibDLL.CSTPadCtrl_Unlock(GetSTPadCtrl());

				Invalidate();
			}
		}

		//-----------------------------------------------------------------
		/// <summary>
		/// The border colour
		/// </summary>
		[Category("STPadLibControl"), Description("The border colour")]
		public unsafe System.Drawing.Color ControlRectColor
		{
			get
			{
				// Uses the same byte layout as ControlBackColor, but here a null native pointer
				// lets ObjectDisposedException escape.
				uint clValue = STPadLibDLL.CSTPadCtrl_GetCtrlOption_RectColor(GetSTPadCtrl());

                return System.Drawing.Color.FromArgb(
					(byte)clValue,
					(byte)(clValue >> 8),
					(byte)(clValue >> 16));
			}

			set
			{
				STPadLibDLL.CSTPadCtrl_Lock(GetSTPadCtrl());

				STPadLibDLL.CSTPadCtrl_SetCtrlOption_RectColor(GetSTPadCtrl(), STPadLib.ToColorRef(value));

				STPadLibDLL.CSTPadCtrl_Unlock(GetSTPadCtrl());

				Invalidate();
			}
		}

		//-----------------------------------------------------------------
		/// <summary>
		/// The colour in which the captured signature is rendered
		/// </summary>
		[Category("STPadLibControl"), Description("The colour in which the captured signature is rendered")]
		public unsafe System.Drawing.Color ControlPenColor
		{
			get
			{
				// Decoded like the other colours, with red in the low byte, then green, then blue.
				uint clValue = STPadLibDLL.CSTPadCtrl_GetCtrlOption_PenColor(GetSTPadCtrl());

				return System.Drawing.Color.FromArgb(
					(byte)clValue, 
					(byte)(clValue >> 8), 
					(byte)(clValue >> 16));
			}

			set
			{
				STPadLibDLL.CSTPadCtrl_Lock(GetSTPadCtrl());

				STPadLibDLL.CSTPadCtrl_SetCtrlOption_PenColor(GetSTPadCtrl(), STPadLib.ToColorRef(value));

				STPadLibDLL.CSTPadCtrl_Unlock(GetSTPadCtrl());

				Invalidate();
			}
		}

		//-----------------------------------------------------------------
		/// <summary>
		/// The pen width with which the captured signature is rendered
		/// </summary>
		[Category("STPadLibControl"), Description("The pen width with which the captured signature is rendered")]
		public unsafe int ControlPenWidth
		{
			get
			{
				return STPadLibDLL.CSTPadCtrl_GetCtrlOption_PenWidth(GetSTPadCtrl());
			}

			set
			{
				STPadLibDLL.CSTPadCtrl_Lock(GetSTPadCtrl());

				// The width is narrowed to a 16-bit short before it reaches native code, so values
				// outside that range wrap; for example, 70000 arrives as 4464.
				STPadLibDLL.CSTPadCtrl_SetCtrlOption_PenWidth(GetSTPadCtrl(), (short)(value));

				STPadLibDLL.CSTPadCtrl_Unlock(GetSTPadCtrl());

				Invalidate();
			}
		}



		//-----------------------------------------------------------------
		/// <summary>
		/// The content of the window
		/// </summary>
		[Category("STPadLibControl"), Description("The content of the window")]
		public unsafe MirrorMode ControlMirrorDisplay
		{
			get
			{
				// The native value is cast directly to MirrorMode, and the setter sends the enum
				// as a short.
				return (MirrorMode)STPadLibDLL.CSTPadCtrl_GetCtrlOption_MirrorDisplay(GetSTPadCtrl());
			}

			set
			{
				STPadLibDLL.CSTPadCtrl_Lock(GetSTPadCtrl());

				STPadLibDLL.CSTPadCtrl_SetCtrlOption_MirrorDisplay(GetSTPadCtrl(), (short)(value));

				STPadLibDLL.CSTPadCtrl_Unlock(GetSTPadCtrl());

				Invalidate();
			}
		}

		//-----------------------------------------------------------------
		public unsafe void ControlSetHotspotMode(HotSpotMode mode, int hotSpotId)
		{
			// Works on the native control under its lock and ignores any return value.
			// SensorSetHotspotMode, further down, forwards to the library instead.
			STPadLibDLL.CSTPadCtrl_Lock(GetSTPadCtrl());

			STPadLibDLL.CSTPadCtrl_SetHotspotMode(GetSTPadCtrl(), (int)mode, hotSpotId);

			STPadLibDLL.CSTPadCtrl_Unlock(GetSTPadCtrl());
		}

		//-----------------------------------------------------------------
		// Device-methods
		//-----------------------------------------------------------------

		// STPadLibControlM::DeviceSetComPort
		public int DeviceSetComPort(string portList)
		{
			// The device members below forward to the library, creating it if needed, and pass its
			// results and exceptions through unchanged.
			return GetSTPadLib().DeviceSetComPort(portList);
		}

		public int DeviceGetComPort(int index)
		{
			return GetSTPadLib().DeviceGetComPort(index);
		}

		public string DeviceGetIPAddress(int index)
		{
			// Address, port and connection type are each looked up by device index in the library.
			return GetSTPadLib().DeviceGetIPAddress(index);
		}

		public int DeviceGetConnectionType(int index)
		{
			return GetSTPadLib().DeviceGetConnectionType(index);
		}

		// STPadLibControlM::DeviceGetCount
		public int DeviceGetCount()
		{
			return GetSTPadLib().DeviceGetCount();
		}

		// STPadLibControlM::DeviceGetInfo
		public void DeviceGetInfo(out String serial, out int type, int index)
		{
			GetSTPadLib().DeviceGetInfo(out serial, out type, index);
		}

		// STPadLibControlM::DeviceGetVersion
		public String DeviceGetVersion(int index)
		{
			return GetSTPadLib().DeviceGetVersion(index);
		}

		// STPadLibControlM::DeviceGetCapabilities
		public PadCapabilities DeviceGetCapabilities(int index)
		{
			return GetSTPadLib().DeviceGetCapabilities(index);
		}

		//-----------------------------------------------------------------
		// STPadLibControlM::DeviceOpen
		public unsafe void DeviceOpen(int index, [MarshalAs(UnmanagedType.U1)]bool eraseDisplay)
		{
			STPadLibDLL.CSTPadCtrl_Lock(GetSTPadCtrl());

			// eraseDisplay is sent as 1 or 0. As elsewhere, the lock is released before a negative
			// result becomes an exception, and the control is repainted only on success.
			int nRet = STPadLibDLL.CSTPadCtrl_DeviceOpen(GetSTPadCtrl(), index, (eraseDisplay ? 1u : 0u), 0);

			STPadLibDLL.CSTPadCtrl_Unlock(GetSTPadCtrl());

			if (nRet < 0)
			{
				throw GetSTPadLib().CreateException(nRet);
			}

			Invalidate();
		}

		/// <summary>
		/// Convenience overload that always erases the display when opening.
		/// </summary>
		public void DeviceOpen(int index)
		{
			DeviceOpen(index, true);
		}


		// STPadLibControlM::DeviceClose
		public unsafe void DeviceClose(int index)
		{
			STPadLibDLL.CSTPadCtrl_Lock(GetSTPadCtrl());

			// Closing goes through the native control under its lock. Unlike DeviceOpen, it does
			// not invalidate the control afterwards.
			int nRet = STPadLibDLL.CSTPadCtrl_DeviceClose(GetSTPadCtrl(), index);

			STPadLibDLL.CSTPadCtrl_Unlock(GetSTPadCtrl());

			if (nRet < 0)
			{
				throw GetSTPadLib().CreateException(nRet);
			}
		}

		// STPadLibControlM::DeviceSetLed
		public void DeviceSetLed(LedColorFlag ledColor)
		{
			GetSTPadLib().DeviceSetLed(ledColor);
		}

		public void DeviceStartService(int type)
		{
			GetSTPadLib().DeviceStartService(type);
		}

		public NFCMode DeviceGetNFCMode(int index)
		{
			return GetSTPadLib().DeviceGetNFCMode(index);
		}

		public void DeviceSetNFCMode(NFCMode mode, int index)
		{
			GetSTPadLib().DeviceSetNFCMode(mode, index);
		}

		/// <summary>
		/// Hidden from IntelliSense but still public; passes the feature name to the library and
		/// returns its result unchanged.
		/// </summary>
		[EditorBrowsable(EditorBrowsableState.Never)]
		public int DeviceDisableFeature(string feature)
		{
			return GetSTPadLib().DeviceDisableFeature(feature);
		}

		/// <summary>
		/// Hidden from IntelliSense; the key and both passwords go to the library unchanged.
		/// </summary>
		[EditorBrowsable(EditorBrowsableState.Never)]
		public int DeviceSetPassword(string key, string currentPassword, string newPassword)
		{
			return GetSTPadLib().DeviceSetPassword(key, currentPassword, newPassword);
		}

		//-----------------------------------------------------------------
		/// <summary>
		/// LED lights up green for a capture process
		/// </summary>
		[Category("STPadLibControl"), Description("LED lights up green for a capture process")]
		public bool DeviceLedDefaultFlag
		{
			// Uses the same cache-and-forward scheme as ControlAppName. The MarshalAs attributes
			// make the bool marshal as a single byte.
			[return: MarshalAs(UnmanagedType.U1)]
			get
			{
				STPadLib stPadLib = m_STPadLib;

				if (stPadLib != null)
				{
					return stPadLib.DeviceLedDefaultFlag;
				}

				return m_DeviceLedDefaultFlag;
			}

			[param: MarshalAs(UnmanagedType.U1)]
			set
			{
				m_DeviceLedDefaultFlag = value;

				STPadLib stPadLib = m_STPadLib;

				if (stPadLib != null)
				{
					stPadLib.DeviceLedDefaultFlag = value;
				}
			}
		}

		//-----------------------------------------------------------------
		// Display-methods
		//-----------------------------------------------------------------

		// STPadLibControlM::DisplaySetTarget
		public DisplayTarget DisplaySetTarget(DisplayTarget target)
		{
			// Returns whatever target value the library reports back.
			return GetSTPadLib().DisplaySetTarget(target);
		}

		//-----------------------------------------------------------------
		// STPadLibControlM::DisplayErase
		public unsafe void DisplayErase()
		{
			STPadLibDLL.CSTPadCtrl_Lock(GetSTPadCtrl());

			// Erases the pad display through the native control under its lock, and a negative
			// result throws after the unlock. Unlike ControlErase, this does not invalidate the
			// control.
			int nRet = STPadLibDLL.CSTPadCtrl_DisplayErase(GetSTPadCtrl());

			STPadLibDLL.CSTPadCtrl_Unlock(GetSTPadCtrl());

			if (nRet < 0)
			{
				throw GetSTPadLib().CreateException(nRet);
			}
		}

		//-----------------------------------------------------------------
		public void DisplayEraseRect(int left, int top, int width, int height)
		{
			GetSTPadLib().DisplayEraseRect(left, top, width, height);
		}

		//-----------------------------------------------------------------
		public void DisplaySetFont(System.Drawing.Font font)
		{
			GetSTPadLib().DisplaySetFont(font);
		}

		//-----------------------------------------------------------------
		public void DisplaySetFontColor(System.ValueType fontColor)
		{
			// The colour is passed as a boxed System.ValueType and is interpreted by the library.
			GetSTPadLib().DisplaySetFontColor(fontColor);
		}

		//-----------------------------------------------------------------
		// STPadLibControlM::DisplaySetText
		public int DisplaySetText(int xPos, int yPos, TextAlignment alignment, string text)
		{
			return GetSTPadLib().DisplaySetText(xPos, yPos, alignment, text);
		}

		//-----------------------------------------------------------------
		public int DisplaySetTextInRect(int left, int top, int width, int height, TextAlignment alignment, string text, TextFlag options)
		{
			return GetSTPadLib().DisplaySetTextInRect(left, top, width, height, alignment, text, options);
		}

		//-----------------------------------------------------------------
		public int DisplaySetTextInRect(int left, int top, int width, int height, TextAlignment alignment, string text)
		{
			// Overload that passes TextFlag.None as the options.
			return GetSTPadLib().DisplaySetTextInRect(left, top, width, height, alignment, text, TextFlag.None);
		}


		//-----------------------------------------------------------------
		// STPadLibControlM::DisplaySetImage
		public void DisplaySetImage(int xPos, int yPos, System.Drawing.Bitmap bitmap)
		{
			// The bitmap is handed to the library as given.
			GetSTPadLib().DisplaySetImage(xPos, yPos, bitmap);
		}

		//-----------------------------------------------------------------
		public void DisplaySetImageFromFile(int xPos, int yPos, string path)
		{
			GetSTPadLib().DisplaySetImageFromFile(xPos, yPos, path);
		}

		// STPadLibControlM::DisplaySetPDF
		public void DisplaySetPDF(int xPos, int yPos, int page, double scale, PdfFlag options)
		{
			GetSTPadLib().DisplaySetPDF(xPos, yPos, page, scale, options);
		}

		// STPadLibControlM::DisplaySetImageFromStore
		public int DisplaySetImageFromStore(DisplayTarget storeId)
		{
			return GetSTPadLib().DisplaySetImageFromStore(storeId);
		}

		//-----------------------------------------------------------------
		public void DisplaySetOverlayRect(int left, int top, int width, int height)
		{
			GetSTPadLib().DisplaySetOverlayRect(left, top, width, height);
		}

		//-----------------------------------------------------------------
		public void DisplaySetScrollPos(int xPos, int yPos)
		{
			GetSTPadLib().DisplaySetScrollPos(xPos, yPos);
		}

		//-----------------------------------------------------------------
		public void DisplayGetScrollPos(out int xPos, out int yPos)
		{
			GetSTPadLib().DisplayGetScrollPos(out xPos, out yPos);
		}

		public int DisplayGetStandbyId(out string id)
		{
			return GetSTPadLib().DisplayGetStandbyId(out id);
		}

		public void DisplaySetStandbyImage(System.Drawing.Bitmap bitmap)
		{
			GetSTPadLib().DisplaySetStandbyImage(bitmap);
		}

		public void DisplaySetStandbyImageFromFile(string path)
		{
			GetSTPadLib().DisplaySetStandbyImageFromFile(path);
		}

		public int DisplayConfigSlideShow(string slideList, int duration)
		{
			return GetSTPadLib().DisplayConfigSlideShow(slideList, duration);
		}

		public int DisplayConfigSlideShowEx(string slideList, string durationList)
		{
			return GetSTPadLib().DisplayConfigSlideShowEx(slideList, durationList);
		}

		//-----------------------------------------------------------------
		public System.Drawing.Bitmap DisplaySaveImageAsStream(DisplayImageFlag options)
		{
			return GetSTPadLib().DisplaySaveImageAsStream(options);
		}

		//-----------------------------------------------------------------
		public void DisplaySaveImageAsFile(string path, System.Drawing.Imaging.ImageFormat fileType, DisplayImageFlag options)
		{
			GetSTPadLib().DisplaySaveImageAsFile(path, fileType, options);
		}

		//-----------------------------------------------------------------
		public void DisplayConfigPen(int width, System.ValueType penColor)
		{
			// Like DisplaySetFontColor, the pen colour is passed as a boxed value for the library
			// to interpret.
			GetSTPadLib().DisplayConfigPen(width, penColor);
		}

		//-----------------------------------------------------------------
		public void DisplaySetBacklight(BacklightMode mode)
		{
			GetSTPadLib().DisplaySetBacklight(mode);
		}

		//-----------------------------------------------------------------
		/// <summary>
		/// The width of the display
		/// </summary>
		[Browsable(false)]
		public int DisplayWidth
		{
			get
			{
				return GetSTPadLib().DisplayWidth;
			}
		}

		//-----------------------------------------------------------------
		/// <summary>
		/// The height of the display
		/// </summary>
		[Browsable(false)]
		public int DisplayHeight
		{
			get
			{
				return GetSTPadLib().DisplayHeight;
			}
		}

		//-----------------------------------------------------------------
		/// <summary>
		/// Abschnitt von DisplayWidth und DisplayHeigth auslesen.
		/// </summary>
		[Browsable(false)]
		public int DisplayTargetWidth
		{
			get
			{
				return GetSTPadLib().DisplayTargetWidth;
			}
		}

		[Browsable(false)]
		public int DisplayTargetHeight
		{
			get
			{
				return GetSTPadLib().DisplayTargetHeight;
			}
		}
		// -------------------------------------------------



		//-----------------------------------------------------------------
		/// <summary>
		/// The speed at which the pad cursor will move to the new location
		/// </summary>
		[Browsable(false)]
		public int DisplayScrollSpeed
		{
			get
			{
				// The null test reads the field directly, so this getter never creates a library.
				// When one is attached, GetSTPadLib just returns it; otherwise the cached value is
				// returned.
				if (m_STPadLib != null)
				{
					return GetSTPadLib().DisplayScrollSpeed;
				}

				return m_DisplayScrollSpeed;
			}

			set
			{
				// Cached first so that a library created later starts with this speed.
				m_DisplayScrollSpeed = value;

				if (m_STPadLib != null)
				{
					GetSTPadLib().DisplayScrollSpeed = value;
				}
			}
		}

		//-----------------------------------------------------------------
		/// <summary>
		/// The rotation angle of the contents that are displayed on the pad
		/// </summary>
		public int DisplayRotation
		{
			get
			{
				if (m_STPadLib != null)
				{
					return GetSTPadLib().DisplayRotation;
				}

				return m_DisplayRotation;
			}

			set
			{
				// Follows the same cache-then-forward pattern as DisplayScrollSpeed.
				m_DisplayRotation = value;

				if (m_STPadLib != null)
				{
					GetSTPadLib().DisplayRotation= value;
				}
			}
		}

		//-----------------------------------------------------------------
		// STPadLibControlM::PDFLoad
		public void PDFLoad(string document, string password)
		{
			GetSTPadLib().PDFLoad(document, password);
		}

		//-----------------------------------------------------------------
		// STPadLibControlM::PDFLoad
		public void PDFLoad(string document)
		{
			// Overloads without a password pass null for it.
			GetSTPadLib().PDFLoad(document, (string)null);
		}

		// STPadLibControlM::PDFLoad
		public void PDFLoad(byte[] document, string password)
		{
			GetSTPadLib().PDFLoad(document, password);
		}

		//-----------------------------------------------------------------
		// STPadLibControlM::PDFLoad
		public void PDFLoad(byte[] document)
		{
			GetSTPadLib().PDFLoad(document, (string)null);
		}

		//-----------------------------------------------------------------
		// STPadLibControlM::PDFLoad
		public void PDFLoad()
		{
			// The parameterless overload calls the library's own parameterless PDFLoad.
			GetSTPadLib().PDFLoad();
		}

		//-----------------------------------------------------------------
		// STPadLibControlM::PDFGetPageCount
		public int PDFGetPageCount()
		{
			return GetSTPadLib().PDFGetPageCount();
		}

		//-----------------------------------------------------------------
		// STPadLibControlM::PDFGetWidth
		public double PDFGetWidth(int page, MeasurementUnit unit)
		{
			return GetSTPadLib().PDFGetWidth(page, unit);
		}

		//-----------------------------------------------------------------
		// STPadLibControlM::PDFGetHeight
		public double PDFGetHeight(int page, MeasurementUnit unit)
		{
			return GetSTPadLib().PDFGetHeight(page, unit);
		}

		//-----------------------------------------------------------------
		// STPadLibControlM::PDFSelectRect
		public void PDFSelectRect(
			int page,
			double left,
			double top,
			double width,
			double height,
			MeasurementUnit unit)
		{
			// The library interprets the rectangle values in the given unit for the given page.
			GetSTPadLib().PDFSelectRect(page, left, top, width, height, unit);
		}

		public void SignatureSetSecureMode([MarshalAs(UnmanagedType.U1)] bool enable)
		{
			GetSTPadLib().SignatureSetSecureMode(enable);
		}

		// STPadLibControlM::SignatureStart
		public void SignatureStart()
		{
			// Starting a capture invalidates the control so its surface is redrawn. SignatureRetry
			// below does the same.
			GetSTPadLib().SignatureStart();
			Invalidate();
		}

		public void SignatureRetry()
		{
			GetSTPadLib().SignatureRetry();
			Invalidate();
		}

		public int SignatureStop()
		{
			// Returns the library's result without invalidating the control.
			return GetSTPadLib().SignatureStop();
		}

		public unsafe int SignatureConfirm()
		{
			// Unlike SignatureStart, confirming goes through the native control. A negative result
			// throws after the unlock, and any other value is returned to the caller.
			STPadLibDLL.CSTPadCtrl_Lock(GetSTPadCtrl());

			int nRet = STPadLibDLL.CSTPadCtrl_SignatureConfirm(GetSTPadCtrl());

			STPadLibDLL.CSTPadCtrl_Unlock(GetSTPadCtrl());

			if (nRet < 0)
			{
				throw GetSTPadLib().CreateException(nRet);
			}

			return nRet;
		}

		// STPadLibControlM::SignatureCancel
		public unsafe void SignatureCancel(EraseOption erase)
		{
			STPadLibDLL.CSTPadCtrl_Lock(GetSTPadCtrl());

			// The public EraseOption is cast directly to the native eraseOption type, so the two
			// enums have to keep matching values.
			int nRet = STPadLibDLL.CSTPadCtrl_SignatureCancel(GetSTPadCtrl(), (CSTPad.eraseOption)erase);

			STPadLibDLL.CSTPadCtrl_Unlock(GetSTPadCtrl());

			if (nRet < 0)
			{
				throw GetSTPadLib().CreateException(nRet);
			}

			// Repaints only after a successful cancel.
			Invalidate();
		}

		// STPadLibControlM::SignatureCancel
		public void SignatureCancel()
		{
			// The default overload erases completely.
			SignatureCancel(EraseOption.Complete);
		}

		//-----------------------------------------------------------------
		public System.Drawing.Bitmap SignatureSaveAsStreamEx(
			int resolution,
			int width,
			int height,
			int penWidth,
			System.ValueType penColor,
			SignatureImageFlag options)
		{
			return GetSTPadLib().SignatureSaveAsStreamEx(resolution, width, height, penWidth, penColor, options);
		}

		//-----------------------------------------------------------------
		public void SignatureSaveAsFileEx(
			string path,
			int resolution,
			int width,
			int height,
			System.Drawing.Imaging.ImageFormat fileType,
			int penWidth,
			System.ValueType penColor,
			SignatureImageFlag options)
		{
			GetSTPadLib().SignatureSaveAsFileEx(path, resolution, width, height, fileType, penWidth, penColor, options);
		}

		//-----------------------------------------------------------------
		// STPadLibControlM::SignatureGetBounds
		public void SignatureGetBounds(out int left, out int top, out int right, out int bottom, SignatureBoundsOption options)
		{
			GetSTPadLib().SignatureGetBounds(out left, out top, out right, out bottom, options);
		}


		//-----------------------------------------------------------------
		public int SignatureScaleToDisplay(int sensorValue)
		{
			return GetSTPadLib().SignatureScaleToDisplay(sensorValue);
		}

		//-----------------------------------------------------------------
		[Browsable(false)]
		public bool SignatureState
		{
			[return: MarshalAs(UnmanagedType.U1)]
			get
			{
				// Reads the state from the library, creating one if none is attached.
				return GetSTPadLib().SignatureState;
			}
		}
		//-----------------------------------------------------------------
		public byte[] SignatureGetSignData()
		{
			return GetSTPadLib().SignatureGetSignData();
		}

    public byte[] SignatureGetIsoData(IsoDataFlag options, byte[] customData, int customDataBlocks)
    {
      // The options, custom bytes and block count go to the library unchanged.
      return GetSTPadLib().SignatureGetIsoData(options, customData, customDataBlocks);
    }

    public SampleRate SensorGetSampleRateMode()
    {
      return GetSTPadLib().SensorGetSampleRateMode();
    }

    //-----------------------------------------------------------------
    // STPadLibControlM::SensorSetSampleRateMode
    public void SensorSetSampleRateMode(SampleRate mode)
      {
        GetSTPadLib().SensorSetSampleRateMode(mode);
      }
      //-----------------------------------------------------------------
      // STPadLibControlM::SensorStartTimer
      public void SensorStartTimer(int waitBeforeAction, int waitAfterAction, TimerOption options)
      {
        // Timer settings go to the library. Its SensorTimeoutOccured event reaches this control's
        // subscribers through the forwarder further down.
        GetSTPadLib().SensorStartTimer(waitBeforeAction, waitAfterAction, options);
      }

      //-----------------------------------------------------------------
      // STPadLibControlM::SensorStopTimer
      public void SensorStopTimer()
      {
        GetSTPadLib().SensorStopTimer();
      }
      //-----------------------------------------------------------------

      // STPadLibControlM::SensorSetScrollArea
      public void SensorSetScrollArea(
          int left,
          int top,
          int width,
          int height)
      {
        GetSTPadLib().SensorSetScrollArea(left, top, width, height);
      }

      public void SensorSetPenScrollingEnabled([MarshalAs(UnmanagedType.U1)] bool enable)
      {
        GetSTPadLib().SensorSetPenScrollingEnabled(enable);
      }

      //-----------------------------------------------------------------
      public void SensorSetSignRect(int left, int top, int width, int height)
      {
        GetSTPadLib().SensorSetSignRect(left, top, width, height);
      }

      //-----------------------------------------------------------------
      public void SensorClearSignRect()
      {
        GetSTPadLib().SensorClearSignRect();
      }

      //-----------------------------------------------------------------
      public int SensorAddHotSpot(int left, int top, int width, int height)
      {
        return GetSTPadLib().SensorAddHotSpot(left, top, width, height);
      }

      //-----------------------------------------------------------------
      public int SensorAddScrollHotSpot(int left, int top, int width, int height, ScrollOption type)
      {
        return GetSTPadLib().SensorAddScrollHotSpot(left, top, width, height, type);
      }

      //-----------------------------------------------------------------
      // STPadLibControlM::SensorClearHotSpots
      public void SensorClearHotSpots()
      {
        GetSTPadLib().SensorClearHotSpots();
      }
      //-----------------------------------------------------------------

      // STPadLibControlM::SensorSetHotspotMode
      public void SensorSetHotspotMode(HotSpotMode mode, int hotSpotId)
      {
        // Sets the hotspot mode through the library, in contrast to ControlSetHotspotMode, which
        // goes to the native control.
        GetSTPadLib().SensorSetHotspotMode(mode, hotSpotId);
      }

      //-----------------------------------------------------------------
      // STPadLibControlM::RSAGenerateSigningCert
      public void RSAGenerateSigningCert(
          int keyLen,
          int validity)
      {
        // Without a device password, the library's Pw variant is called with null.
        GetSTPadLib().RSAGenerateSigningCertPw(keyLen, validity, null);
      }

      //-----------------------------------------------------------------
      // STPadLibControlM::RSAGenerateSigningCertPw
      public void RSAGenerateSigningCertPw(
          int keyLen,
          int validity,
          string devicePassword)
      {
        GetSTPadLib().RSAGenerateSigningCertPw(keyLen, validity, devicePassword);
      }

      //-----------------------------------------------------------------
      // STPadLibControlM::RSASetSigningCert
      public void RSASetSigningCert(string cert, string password)
      {
        // Both RSASetSigningCert overloads forward to the library's Pw variant with a null device
        // password.
        GetSTPadLib().RSASetSigningCertPw(cert, password, (string)null);
      }

      //-----------------------------------------------------------------
      // STPadLibControlM::RSASetSigningCert
      public void RSASetSigningCert(X509Certificate2 cert, string password)
      {
        GetSTPadLib().RSASetSigningCertPw(cert, password, (string)null);
      }

      //-----------------------------------------------------------------
      // STPadLibControlM::RSASetSigningCertPw
      public void RSASetSigningCertPw(string cert, string password, string devicePassword)
      {
        GetSTPadLib().RSASetSigningCertPw(cert, password, devicePassword);
      }

      //-----------------------------------------------------------------
      // STPadLibControlM::RSASetSigningCertPw
      public void RSASetSigningCertPw(X509Certificate2 cert, string password, string devicePassword)
      {
        GetSTPadLib().RSASetSigningCertPw(cert, password, devicePassword);
      }

      //-----------------------------------------------------------------
      // STPadLibControlM::RSASaveSigningCertAsStream
      public object RSASaveSigningCertAsStream(CertType type)
      {
        return GetSTPadLib().RSASaveSigningCertAsStream(type);
      }

      //-----------------------------------------------------------------
      // STPadLibControlM::RSASaveSigningCertAsFile
      public void RSASaveSigningCertAsFile(string path, CertType type)
      {
        GetSTPadLib().RSASaveSigningCertAsFile(path, type);
      }

      //-----------------------------------------------------------------
      public void RSASetHash(HashAlgo algorithm)
      {
        GetSTPadLib().RSASetHash(algorithm);
      }

      //-----------------------------------------------------------------
      public void RSASetHash(byte[] data, HashAlgo algorithm, HashFlag options)
      {
        GetSTPadLib().RSASetHash(data, algorithm, options);
      }

      /// <summary>
      /// Kept for callers that pass a SignFlag; it forwards to the library overload with the same
      /// parameter types, and the compiler warns wherever it is used.
      /// </summary>
      [System.Obsolete("Please use RSASetHash(byte[] data, HashAlgo algorithm, HashFlag options)")]
      public void RSASetHash(byte[] data, HashAlgo algorithm, SignFlag options)
      {
        GetSTPadLib().RSASetHash(data, algorithm, options);
      }

      //-----------------------------------------------------------------
      public byte[] RSACreateDisplayHash(
          HashAlgo algorithm,
          DisplayTarget source)
      {
        return GetSTPadLib().RSACreateDisplayHash(algorithm, source);
      }

      //-----------------------------------------------------------------
      public System.Drawing.Bitmap RSACreateHashedImage(
          byte[] imageData,
          System.ValueType backColor,
          int nModelType)
      {
        return GetSTPadLib().RSACreateHashedImage(imageData, backColor, nModelType);
      }

      //-----------------------------------------------------------------
      public byte[] RSASign(
          RSAScheme scheme,
          HashValue hashValue,
          SignFlag options)
      {
        return GetSTPadLib().RSASign(scheme, hashValue, options);
      }

      //-----------------------------------------------------------------
      // STPadLibControlM::RSASetEncryptionCert
      public void RSASetEncryptionCert(string cert)
      {
        // The encryption-certificate overloads without a device password call the Pw variant with
        // null. The parameterless overload calls the library's parameterless method instead.
        GetSTPadLib().RSASetEncryptionCertPw(cert, (string)null);
      }

      //-----------------------------------------------------------------
      // STPadLibControlM::RSASetEncryptionCert
      public void RSASetEncryptionCert(X509Certificate2 cert)
      {
        GetSTPadLib().RSASetEncryptionCertPw(cert, (string)null);
      }

      //-----------------------------------------------------------------
      // STPadLibControlM::RSASetEncryptionCert
      public void RSASetEncryptionCert()
      {
        GetSTPadLib().RSASetEncryptionCert();
      }

      //-----------------------------------------------------------------
      // STPadLibControlM::RSASetEncryptionCertPw
      public void RSASetEncryptionCertPw(string cert, string devicePassword)
      {
        GetSTPadLib().RSASetEncryptionCertPw(cert, devicePassword);
      }

      //-----------------------------------------------------------------
      // STPadLibControlM::RSASetEncryptionCertPw
      public void RSASetEncryptionCertPw(X509Certificate2 cert, string devicePassword)
      {
        GetSTPadLib().RSASetEncryptionCertPw(cert, devicePassword);
      }

      //-----------------------------------------------------------------
      // STPadLibControlM::RSASetEncryptionCertPw
      public void RSASetEncryptionCertPw(string devicePassword)
      {
        GetSTPadLib().RSASetEncryptionCertPw(devicePassword);
      }

      //-----------------------------------------------------------------
      // STPadLibControlM::RSAGetEncryptionCertId
      public String RSAGetEncryptionCertId()
      {
        return GetSTPadLib().RSAGetEncryptionCertId();
      }

      //-----------------------------------------------------------------
      // STPadLibControlM::RSAGetSignData
      public byte[] RSAGetSignData(SignDataGetFlag options)
      {
        return GetSTPadLib().RSAGetSignData(options);
      }

    //-----------------------------------------------------------------
		// STPadLibControlM::RSADecryptSignData
		public byte[] RSADecryptSignData(ref SignDataDecryptFlag extraData)
		{
			// Passes null for the encrypted data, certificate and password, so their handling is
			// left to the library. extraData goes by reference, so the library's value for it
			// reaches the caller.
			return GetSTPadLib().RSADecryptSignData((byte[])null, (string)null, (string)null, ref extraData);
		}

		//-----------------------------------------------------------------
		// STPadLibControlM::RSADecryptSignData
		public byte[] RSADecryptSignData(byte[] encrypted, string cert, string password, ref SignDataDecryptFlag extraData)
		{
			return GetSTPadLib().RSADecryptSignData(encrypted, cert, password, ref extraData);
		}

		//-----------------------------------------------------------------
		// STPadLibControlM::RSADecryptSignData
		public byte[] RSADecryptSignData(byte[] encrypted, X509Certificate2 cert, string password, ref SignDataDecryptFlag extraData)
		{
			return GetSTPadLib().RSADecryptSignData(encrypted, cert, password, ref extraData);
		}


		//-----------------------------------------------------------------
		// STPadLibControlM::STPadLibControl_DeviceDisconnected
		private void STPadLibControl_DeviceDisconnected(object sender, DeviceDisconnectedEventArgs e)
		{
			// The delegate is copied to a local before the null test, so unsubscribing between
			// test and call cannot cause a null invocation. The event is re-raised with this
			// control as sender and the library's arguments unchanged.
			DeviceDisconnectedEventHandler handler = DeviceDisconnected;
			if (handler != null)
			{
				handler(this, e);
			}
		}

		//-----------------------------------------------------------------
		// STPadLibControlM::STPadLibControl_SensorHotSpotPressed
		private void STPadLibControl_SensorHotSpotPressed(object sender, SensorHotSpotPressedEventArgs e)
		{
			// Uses the same copy-then-invoke forwarding as for DeviceDisconnected.
			SensorHotSpotPressedEventHandler handler = SensorHotSpotPressed;
			if (handler != null)
			{
				handler(this, e);
			}
		}

		//-----------------------------------------------------------------
		// STPadLibControlM::STPadLibControl_SensorTimeoutOccured
		private void STPadLibControl_SensorTimeoutOccured(object sender, SensorTimeoutOccuredEventArgs e)
		{
			// Re-raises the library's timeout event with this control as sender.
			SensorTimeoutOccuredEventHandler handler = SensorTimeoutOccured;
			if (handler != null)
			{
				handler(this, e);
			}
		}

		//-----------------------------------------------------------------
		// STPadLibControlM::STPadLibControl_DisplayScrollPosChanged
		private void STPadLibControl_DisplayScrollPosChanged(object sender, DisplayScrollPosChangedEventArgs e)
		{
			// Re-raises the library's scroll-position event with this control as sender.
			DisplayScrollPosChangedEventHandler handler = DisplayScrollPosChanged;
			if (handler != null)
			{
				handler(this, e);
			}
		}

		//-----------------------------------------------------------------
		// STPadLibControlM::STPadLibControl_SignatureDataReceived
		private void STPadLibControl_SignatureDataReceived(object sender, SignatureDataReceivedEventArgs e)
		{
			// Re-raises the library's signature-data event with this control as sender.
			SignatureDataReceivedEventHandler handler = SignatureDataReceived;
			if (handler != null)
			{
				handler(this, e);
			}
		}


		/// <summary>
		/// Acts only when the control becomes visible. Under the native lock it passes the window
		/// handle and the current size to the native control, and reading this.Handle creates the
		/// window handle if it does not exist yet. The inner finally releases the lock even if
		/// those calls throw.
		/// </summary>
		private unsafe void STPadLibControl_VisibleChanged(object sender, System.EventArgs e)
		{
			if (this.Visible == true)
			{
				try
				{
					// If the native pointer is already null, this throws before the lock is taken,
					// so the outer catch runs and no Unlock is attempted.
					STPadLibDLL.CSTPadCtrl_Lock(GetSTPadCtrl());

					try
					{
						// Window-Handle an Control zuweisen
						STPadLibDLL.CSTPadCtrl_SetCtrlHandle(GetSTPadCtrl(), this.Handle);
						System.Drawing.Size sizeCtrl = this.Size;
						STPadLibDLL.CSTPadCtrl_WindowPosChanged(GetSTPadCtrl(), sizeCtrl.Width, sizeCtrl.Height, true, false);
					}
					finally
					{
						STPadLibDLL.CSTPadCtrl_Unlock(GetSTPadCtrl());
					}
				}
				catch (ObjectDisposedException)
				{
					// if the control has been disposed, but someone tries to make 
					// it visible again, we just do nothing - in this case
				}
			}
		}


		/// <summary>
		/// Lazily creates the library on first use. A new instance is seeded with the four cached
		/// settings, attached through ControlSetSTPadLib, and only then marked as owned, because
		/// ControlSetSTPadLib resets the owner flag. Later calls return the attached instance
		/// without creating another.
		/// </summary>
		private STPadLib GetSTPadLib()
		{
			if (m_STPadLib == null)
			{
				STPadLib stPadLib = new STPadLib();

				if (stPadLib == null)
				{
					throw new STPadException(-118);
				}

				stPadLib.ControlAppName = m_ControlAppName;
				stPadLib.DeviceLedDefaultFlag = m_DeviceLedDefaultFlag;
				stPadLib.DisplayScrollSpeed = m_DisplayScrollSpeed;
				stPadLib.DisplayRotation = m_DisplayRotation;

				ControlSetSTPadLib(stPadLib);

				m_bIsSTPadLibOwner = true;
			}

			return m_STPadLib;
		}

		/// <summary>
		/// Central null check for the native pointer. Every native call in this class fetches the
		/// pointer through here, so while it is null they all fail with ObjectDisposedException
		/// naming STPadLibControl.
		/// </summary>
		private unsafe CSTPadCtrl *GetSTPadCtrl()
		{
			unsafe
			{
				CSTPadCtrl * pCtrl = m_pSTPadCtrl;

				if (pCtrl == null)
				{
					throw new System.ObjectDisposedException("STPadLibControl");
				}

				return pCtrl;
			}
		}


		// STPadLibControlM::Callback
		private static void Callback(int nEvent, IntPtr pData, int nDataSize, IntPtr pCustomPar)
		{
			// Only this one event number is acted on; all others are ignored.
			if (nEvent == 5)
			{
				// pCustomPar is treated as a GCHandle to the control. GCHandle.FromIntPtr requires
				// that handle to still be allocated, so it must outlive every callback.
				System.Runtime.InteropServices.GCHandle gch = System.Runtime.InteropServices.GCHandle.FromIntPtr(pCustomPar);
				// Recovers the control and calls GetSTPadLib on it, which creates and attaches an
				// owned library if none is attached yet.
				STPadLibControl ctrl = (STPadLibControl)gch.Target;
				
				// the following line is here for underlying mechanisms etc. and should not be deleted
				STPadLib padLib = ctrl.GetSTPadLib();
			}
		}


		/// <summary>
		/// Whether drag and drop is allowed in general
		/// </summary>
		[Browsable(false), EditorBrowsable(EditorBrowsableState.Never)]
        public override bool AllowDrop
        {
            // This override and the hidden properties below keep the base behaviour and only hide
            // the members from the designer and IntelliSense. MarshalAs U1 marshals the bool as a
            // single byte.
            [return: MarshalAs(UnmanagedType.U1)]
            get
            {
                return base.AllowDrop;
            }
            [param: MarshalAs(UnmanagedType.U1)]
            set
            {
                base.AllowDrop = value;
            }
        }

        /// <summary>
        /// True, whenever scrolling is allowed, on container controls
        /// </summary>
        [EditorBrowsable(EditorBrowsableState.Never), Localizable(true), Browsable(false)]
        public override bool AutoScroll
        {
            [return: MarshalAs(UnmanagedType.U1)]
            get
            {
                return base.AutoScroll;
            }
            [param: MarshalAs(UnmanagedType.U1)]
            set
            {
                base.AutoScroll = value;
            }
        }

        /// <summary>
        /// The minimum margin, in pixels, around the control.
        /// </summary>
        [Browsable(false), EditorBrowsable(EditorBrowsableState.Never), Localizable(true)]
        public new System.Drawing.Size AutoScrollMargin
        {
            // Declared with new because the base member is not virtual. Code holding a base-type
            // reference reaches the base member directly, which behaves the same.
            get
            {
                return base.AutoScrollMargin;
            }
            set
            {
                base.AutoScrollMargin = value;
            }
        }

        /// <summary>
        /// The minimum size of the auto-scroll.
        /// </summary>
        [Browsable(false), EditorBrowsable(EditorBrowsableState.Never), Localizable(true)]
        public new System.Drawing.Size AutoScrollMinSize
        {
            get
            {
                return base.AutoScrollMinSize;
            }
            set
            {
                base.AutoScrollMinSize = value;
            }
        }

        /// <summary>
        /// Gets/sets the background colour for the control
        /// </summary>
        [Browsable(false), EditorBrowsable(EditorBrowsableState.Never)]
        public override System.Drawing.Color BackColor
        {
            get
            {
                // Unlike the other overrides, BackColor is redirected to the native option through
                // ControlBackColor. Reading it returns white while the native pointer is null, and
                // setting it invalidates the control.
                return ControlBackColor;
            }
            set
            {
                ControlBackColor = value;
            }
        }

        /// <summary>
        /// The background image for the control
        /// </summary>
        [EditorBrowsable(EditorBrowsableState.Never), Browsable(false), Localizable(true)]
        public override System.Drawing.Image BackgroundImage
        {
            get
            {
                return base.BackgroundImage;
            }
            set
            {
                base.BackgroundImage = value;
            }
        }

        /// <summary>
        /// The background image layout as defined in the <see cref="T:System.Windows.Forms.ImageLayout" /> enumeration.
        /// </summary>
        [Localizable(true), EditorBrowsable(EditorBrowsableState.Never), Browsable(false)]
        public override System.Windows.Forms.ImageLayout BackgroundImageLayout
        {
            get
            {
                return base.BackgroundImageLayout;
            }
            set
            {
                base.BackgroundImageLayout = value;
            }
        }

        /// <summary>
        /// The shortcut menu associated with this control.
        /// </summary>
        [Browsable(false), EditorBrowsable(EditorBrowsableState.Never)]
        public override System.Windows.Forms.ContextMenuStrip ContextMenuStrip
        {
            get
            {
                return base.ContextMenuStrip;
            }
            set
            {
                base.ContextMenuStrip = value;
            }
        }

        /// <summary>
        /// The font of the text displayed by the control
        /// </summary>
        [Browsable(false), EditorBrowsable(EditorBrowsableState.Never), Localizable(true)]
        public override System.Drawing.Font Font
        {
            // Font keeps the base value. Pad text uses DisplaySetFont, which goes to the library.
            get
            {
                return base.Font;
            }
            set
            {
                base.Font = value;
            }
        }

        /// <summary>
        /// The foreground colour of the control
        /// </summary>
        [Browsable(false), EditorBrowsable(EditorBrowsableState.Never)]
        public override System.Drawing.Color ForeColor
        {
            get
            {
                return base.ForeColor;
            }
            set
            {
                base.ForeColor = value;
            }
        }

        /// <summary>
        /// Gets or sets the IME (Input Method Editor) mode of the control
        /// </summary>
        [EditorBrowsable(EditorBrowsableState.Never), Browsable(false), Localizable(true)]
        public new System.Windows.Forms.ImeMode ImeMode
        {
            get
            {
                return base.ImeMode;
            }
            set
            {
                base.ImeMode = value;
            }
        }

        /// <summary>
        /// The space between controls
        /// </summary>
        [Localizable(true), Browsable(false), EditorBrowsable(EditorBrowsableState.Never)]
        public new System.Windows.Forms.Padding Padding
        {
            get
            {
                return base.Padding;
            }
            set
            {
                base.Padding = value;
            }
        }

        /// <summary>
        /// This property is not relevant for this class.
        /// </summary>
        [Browsable(false), Localizable(true), EditorBrowsable(EditorBrowsableState.Never)]
        public override System.Windows.Forms.RightToLeft RightToLeft
        {
            get
            {
                return base.RightToLeft;
            }
            set
            {
                base.RightToLeft = value;
            }
        }

        /// <summary>
        /// The tab order
        /// </summary>
        [Localizable(true), Browsable(false), EditorBrowsable(EditorBrowsableState.Never)]
        public new int TabIndex
        {
            get
            {
                return base.TabIndex;
            }
            set
            {
                base.TabIndex = value;
            }
        }

        /// <summary>
        /// Indicates whether activation by Tab is enabled
        /// </summary>
        [Browsable(false), EditorBrowsable(EditorBrowsableState.Never)]
        public new bool TabStop
        {
            [return: MarshalAs(UnmanagedType.U1)]
            get
            {
                return base.TabStop;
            }
            [param: MarshalAs(UnmanagedType.U1)]
            set
            {
                base.TabStop = value;
            }
        }

		//-----------------------------------------------------------------
    } // End Class STPadLibControl


} // End Namespace STPadLibNet
