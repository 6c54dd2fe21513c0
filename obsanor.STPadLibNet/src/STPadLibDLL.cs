/*
 * Declares the native library's entry points for P/Invoke. Control functions take a CSTPadCtrl
 * pointer, and library functions take the IntPtr returned by STPadLib_Create. Strings use
 * DllImport's default ANSI marshalling, StringBuilder arguments are caller-sized output buffers,
 * and byte and int arrays pass as pointers to their first element. Ref and out ints are written by
 * the library.
 */
using System;
using System.Runtime.InteropServices;
using System.Text;

namespace obsanor.STPadLibNet
{
    /// <summary>
    /// The entry points of the pad's native library. Negative return values are error codes.
    /// </summary>
    internal static unsafe class STPadLibDLL
    {
        /// <summary>
        /// The name has no extension; the runtime's loader adds the platform's file suffix, such as
        /// .dll on Windows, when it looks the library up.
        /// </summary>
        private const string Library = "STPadLib";

        //-----------------------------------------------------------------
        // Control
        //-----------------------------------------------------------------

        [DllImport(Library)] internal static extern CSTPadCtrl* CSTPadCtrl_Create(CallbackPtr callback, IntPtr customPar);
        /// <summary>
        /// CSTPadCtrl_Create turns its delegate into a function pointer that stays valid only while
        /// the delegate is referenced, which is why the control holds a GCHandle to it. Destroy
        /// ends the object's life, and the control nulls its pointer straight after.
        /// </summary>
        [DllImport(Library)] internal static extern void CSTPadCtrl_Destroy(CSTPadCtrl* pCtrl);
        /// <summary>
        /// Lock and Unlock bracket every call the control's event handlers make into the object.
        /// Unlock sits in a finally block, so an exception cannot leave the object locked.
        /// </summary>
        [DllImport(Library)] internal static extern void CSTPadCtrl_Lock(CSTPadCtrl* pCtrl);
        [DllImport(Library)] internal static extern void CSTPadCtrl_Unlock(CSTPadCtrl* pCtrl);
        /// <summary>
        /// Takes the IntPtr from STPadLib_Create, the same handle that every STPadLib_ function
        /// below takes.
        /// </summary>
        [DllImport(Library)] internal static extern void CSTPadCtrl_SetSTPadLib(CSTPadCtrl* pCtrl, IntPtr pLib);
        [DllImport(Library)] internal static extern void CSTPadCtrl_SetCtrlHandle(CSTPadCtrl* pCtrl, IntPtr hWnd);
        /// <summary>
        /// By default bool marshals as a 4-byte Win32 BOOL; the control passes its Width, Height
        /// and Visible, with moved set to false.
        /// </summary>
        [DllImport(Library)] internal static extern void CSTPadCtrl_WindowPosChanged(CSTPadCtrl* pCtrl, int width, int height, bool visible, bool moved);
        /// <summary>
        /// The colour getters and setters carry colours as uint values, not as Color.
        /// </summary>
        [DllImport(Library)] internal static extern uint CSTPadCtrl_GetCtrlOption_BackColor(CSTPadCtrl* pCtrl);
        [DllImport(Library)] internal static extern void CSTPadCtrl_SetCtrlOption_BackColor(CSTPadCtrl* pCtrl, uint color);
        [DllImport(Library)] internal static extern uint CSTPadCtrl_GetCtrlOption_RectColor(CSTPadCtrl* pCtrl);
        [DllImport(Library)] internal static extern void CSTPadCtrl_SetCtrlOption_RectColor(CSTPadCtrl* pCtrl, uint color);
        [DllImport(Library)] internal static extern uint CSTPadCtrl_GetCtrlOption_PenColor(CSTPadCtrl* pCtrl);
        [DllImport(Library)] internal static extern void CSTPadCtrl_SetCtrlOption_PenColor(CSTPadCtrl* pCtrl, uint color);
        /// <summary>
        /// The pen width and mirror setters take a short while their getters return int, so a
        /// caller must fit the value into 16 bits.
        /// </summary>
        [DllImport(Library)] internal static extern int CSTPadCtrl_GetCtrlOption_PenWidth(CSTPadCtrl* pCtrl);
        [DllImport(Library)] internal static extern void CSTPadCtrl_SetCtrlOption_PenWidth(CSTPadCtrl* pCtrl, short width);
        [DllImport(Library)] internal static extern int CSTPadCtrl_GetCtrlOption_MirrorDisplay(CSTPadCtrl* pCtrl);
        [DllImport(Library)] internal static extern void CSTPadCtrl_SetCtrlOption_MirrorDisplay(CSTPadCtrl* pCtrl, short mode);
        [DllImport(Library)] internal static extern int CSTPadCtrl_SetHotspotMode(CSTPadCtrl* pCtrl, int mode, int hotSpotId);
        /// <summary>
        /// Unlike STPadLib_DeviceOpen, which takes a bool, this takes eraseDisplay as a uint plus a
        /// reserved int.
        /// </summary>
        [DllImport(Library)] internal static extern int CSTPadCtrl_DeviceOpen(CSTPadCtrl* pCtrl, int index, uint eraseDisplay, int reserved);
        [DllImport(Library)] internal static extern int CSTPadCtrl_DeviceClose(CSTPadCtrl* pCtrl, int index);
        [DllImport(Library)] internal static extern int CSTPadCtrl_DisplayErase(CSTPadCtrl* pCtrl);
        [DllImport(Library)] internal static extern int CSTPadCtrl_Erase(CSTPadCtrl* pCtrl);
        [DllImport(Library)] internal static extern int CSTPadCtrl_SignatureConfirm(CSTPadCtrl* pCtrl);
        /// <summary>
        /// The enum argument is marshalled as its underlying integer type.
        /// </summary>
        [DllImport(Library)] internal static extern int CSTPadCtrl_SignatureCancel(CSTPadCtrl* pCtrl, CSTPad.eraseOption erase);
        /// <summary>
        /// The control passes the mouse position in client pixels and PEN_UP, PEN_DOWN or PEN_MOVE
        /// as kind.
        /// </summary>
        [DllImport(Library)] internal static extern void CSTPadCtrl_PenEvent(CSTPadCtrl* pCtrl, int x, int y, int kind);
        /// <summary>
        /// Paint calls this with a null array and 0 to size its buffer, then again with max points.
        /// Because int[] is blittable, the array is pinned and the library writes into it in place.
        /// </summary>
        [DllImport(Library)] internal static extern int CSTPadCtrl_GetStrokes(CSTPadCtrl* pCtrl, int[] points, int max);

        //-----------------------------------------------------------------
        // Library object
        //-----------------------------------------------------------------

        [DllImport(Library)] internal static extern IntPtr STPadLib_Create(CallbackPtr callback, IntPtr customPar);
        /// <summary>
        /// STPadLib_Create has the same callback and custom-parameter shape as CSTPadCtrl_Create,
        /// so its delegate must also stay referenced while the library object exists.
        /// </summary>
        [DllImport(Library)] internal static extern void STPadLib_Destroy(IntPtr pLib);
        [DllImport(Library)] internal static extern void STPadLib_SetCtrl(IntPtr pLib, CSTPadCtrl* pCtrl);
        /// <summary>
        /// Each StringBuilder call passes a buffer and its size, and the text is copied back as
        /// ANSI after the call, so the builder's capacity must be at least size.
        /// </summary>
        [DllImport(Library)] internal static extern int STPadLib_GetErrorText(int error, StringBuilder text, int size);
        /// <summary>
        /// A plain string goes in only, as a null-terminated ANSI copy that is freed when the call
        /// returns.
        /// </summary>
        [DllImport(Library)] internal static extern void STPadLib_SetAppName(IntPtr pLib, string name);
        [DllImport(Library)] internal static extern int STPadLib_GetAppName(IntPtr pLib, StringBuilder name, int size);
        [DllImport(Library)] internal static extern int STPadLib_GetVersion(StringBuilder version, int size);
        [DllImport(Library)] internal static extern void STPadLib_SetLogDirectory(IntPtr pLib, string path);
        /// <summary>
        /// Both the bool parameter and GetLedDefaultFlag's bool result marshal as a 4-byte BOOL,
        /// where any non-zero value reads back as true.
        /// </summary>
        [DllImport(Library)] internal static extern void STPadLib_SetLedDefaultFlag(IntPtr pLib, bool flag);
        [DllImport(Library)] internal static extern bool STPadLib_GetLedDefaultFlag(IntPtr pLib);
        [DllImport(Library)] internal static extern void STPadLib_SetScrollSpeed(IntPtr pLib, int speed);
        [DllImport(Library)] internal static extern int STPadLib_GetScrollSpeed(IntPtr pLib);
        [DllImport(Library)] internal static extern void STPadLib_SetRotation(IntPtr pLib, int rotation);
        [DllImport(Library)] internal static extern int STPadLib_GetRotation(IntPtr pLib);

        //-----------------------------------------------------------------
        // Device
        //-----------------------------------------------------------------

        [DllImport(Library)] internal static extern int STPadLib_DeviceSetComPort(IntPtr pLib, string portList);
        /// <summary>
        /// DeviceSetComPort takes a semicolon-separated list. The tests pass "HID;", "all;" and
        /// "HID;all;", and the list decides which pads DeviceGetCount reports.
        /// </summary>
        [DllImport(Library)] internal static extern int STPadLib_DeviceGetCount(IntPtr pLib);
        /// <summary>
        /// serial is a caller-sized buffer and type an out int that the library writes. index
        /// counts from 0 among the pads the port list admits.
        /// </summary>
        [DllImport(Library)] internal static extern int STPadLib_DeviceGetInfo(IntPtr pLib, int index, StringBuilder serial, int size, out int type);
        [DllImport(Library)] internal static extern int STPadLib_DeviceGetVersion(IntPtr pLib, int index, StringBuilder version, int size);
        [DllImport(Library)] internal static extern int STPadLib_DeviceGetComPort(IntPtr pLib, int index);
        [DllImport(Library)] internal static extern int STPadLib_DeviceGetConnectionType(IntPtr pLib, int index);
        [DllImport(Library)] internal static extern int STPadLib_DeviceGetIPAddress(IntPtr pLib, int index, StringBuilder address, int size);
        [DllImport(Library)] internal static extern int STPadLib_DeviceGetCapabilities(IntPtr pLib, int index);
        [DllImport(Library)] internal static extern int STPadLib_DeviceOpen(IntPtr pLib, int index, bool eraseDisplay);
        [DllImport(Library)] internal static extern int STPadLib_DeviceClose(IntPtr pLib, int index);
        [DllImport(Library)] internal static extern int STPadLib_DeviceSetLed(IntPtr pLib, int color);
        [DllImport(Library)] internal static extern int STPadLib_DeviceStartService(IntPtr pLib, int type);
        [DllImport(Library)] internal static extern int STPadLib_DeviceGetNFCMode(IntPtr pLib, int index);
        [DllImport(Library)] internal static extern int STPadLib_DeviceSetNFCMode(IntPtr pLib, int mode, int index);
        [DllImport(Library)] internal static extern int STPadLib_DeviceDisableFeature(IntPtr pLib, string feature);
        [DllImport(Library)] internal static extern int STPadLib_DeviceSetPassword(IntPtr pLib, string key, string currentPassword, string newPassword);

        //-----------------------------------------------------------------
        // Display
        //-----------------------------------------------------------------

        [DllImport(Library)] internal static extern int STPadLib_DisplayGetWidth(IntPtr pLib);
        [DllImport(Library)] internal static extern int STPadLib_DisplayGetHeight(IntPtr pLib);
        [DllImport(Library)] internal static extern int STPadLib_DisplayGetTargetWidth(IntPtr pLib);
        [DllImport(Library)] internal static extern int STPadLib_DisplayGetTargetHeight(IntPtr pLib);
        /// <summary>
        /// Returns the chosen target as an int. In the tests, new stores are numbered up from 3 and
        /// 1 comes back once no store is free.
        /// </summary>
        [DllImport(Library)] internal static extern int STPadLib_DisplaySetTarget(IntPtr pLib, int target);
        [DllImport(Library)] internal static extern int STPadLib_DisplayEraseRect(IntPtr pLib, int left, int top, int width, int height);
        [DllImport(Library)] internal static extern int STPadLib_DisplaySetFont(IntPtr pLib, string name, int size, int style);
        [DllImport(Library)] internal static extern int STPadLib_DisplaySetFontColor(IntPtr pLib, uint color);
        [DllImport(Library)] internal static extern int STPadLib_DisplaySetText(IntPtr pLib, int xPos, int yPos, int alignment, string text);
        [DllImport(Library)] internal static extern int STPadLib_DisplaySetTextInRect(IntPtr pLib, int left, int top, int width, int height, int alignment, string text, int options);
        /// <summary>
        /// pixels is a raw pointer owned by the caller, which must keep it valid for the call;
        /// width and height describe that buffer.
        /// </summary>
        [DllImport(Library)] internal static extern int STPadLib_DisplaySetImage(IntPtr pLib, int xPos, int yPos, IntPtr pixels, int width, int height);
        [DllImport(Library)] internal static extern int STPadLib_DisplaySetImageFromFile(IntPtr pLib, int xPos, int yPos, string path);
        [DllImport(Library)] internal static extern int STPadLib_DisplaySetPDF(IntPtr pLib, int xPos, int yPos, int page, double scale, int options);
        [DllImport(Library)] internal static extern int STPadLib_DisplaySetImageFromStore(IntPtr pLib, int storeId);
        [DllImport(Library)] internal static extern int STPadLib_DisplaySetOverlayRect(IntPtr pLib, int left, int top, int width, int height);
        [DllImport(Library)] internal static extern int STPadLib_DisplaySetScrollPos(IntPtr pLib, int xPos, int yPos);
        [DllImport(Library)] internal static extern int STPadLib_DisplayGetScrollPos(IntPtr pLib, out int xPos, out int yPos);
        [DllImport(Library)] internal static extern int STPadLib_DisplayGetStandbyId(IntPtr pLib, StringBuilder id, int size);
        [DllImport(Library)] internal static extern int STPadLib_DisplaySetStandbyImage(IntPtr pLib, IntPtr pixels, int width, int height);
        [DllImport(Library)] internal static extern int STPadLib_DisplaySetStandbyImageFromFile(IntPtr pLib, string path);
        [DllImport(Library)] internal static extern int STPadLib_DisplayConfigSlideShow(IntPtr pLib, string slideList, int duration);
        [DllImport(Library)] internal static extern int STPadLib_DisplayConfigSlideShowEx(IntPtr pLib, string slideList, string durationList);
        /// <summary>
        /// ref width and height are read by the library and written back, so the caller sets them
        /// before the call and reads them after.
        /// </summary>
        [DllImport(Library)] internal static extern int STPadLib_DisplaySaveImageAsStream(IntPtr pLib, IntPtr pixels, ref int width, ref int height, int options);
        [DllImport(Library)] internal static extern int STPadLib_DisplayConfigPen(IntPtr pLib, int width, uint color);
        [DllImport(Library)] internal static extern int STPadLib_DisplaySetBacklight(IntPtr pLib, int mode);

        //-----------------------------------------------------------------
        // PDF
        //-----------------------------------------------------------------

        [DllImport(Library)] internal static extern int STPadLib_PDFLoad(IntPtr pLib, string path, byte[] data, int length, string password);
        /// <summary>
        /// PDFLoad takes a path, a byte array with its length, and a password; a null array or null
        /// string marshals as a null pointer.
        /// </summary>
        [DllImport(Library)] internal static extern int STPadLib_PDFGetPageCount(IntPtr pLib);
        [DllImport(Library)] internal static extern int STPadLib_PDFGetSize(IntPtr pLib, int page, int unit, bool height, out double size);
        [DllImport(Library)] internal static extern int STPadLib_PDFSelectRect(IntPtr pLib, int page, double left, double top, double width, double height, int unit);

        //-----------------------------------------------------------------
        // Signature
        //-----------------------------------------------------------------

        [DllImport(Library)] internal static extern int STPadLib_SignatureSetSecureMode(IntPtr pLib, bool enable);
        [DllImport(Library)] internal static extern int STPadLib_SignatureStart(IntPtr pLib);
        [DllImport(Library)] internal static extern int STPadLib_SignatureRetry(IntPtr pLib);
        [DllImport(Library)] internal static extern int STPadLib_SignatureStop(IntPtr pLib);
        [DllImport(Library)] internal static extern int STPadLib_SignatureGetState(IntPtr pLib);
        [DllImport(Library)] internal static extern int STPadLib_SignatureScaleToDisplay(IntPtr pLib, int sensorValue);
        /// <summary>
        /// The four bounds come back as out ints. The tests see display-relative bounds of 40, 160,
        /// 600, 160 for a horizontal stroke.
        /// </summary>
        [DllImport(Library)] internal static extern int STPadLib_SignatureGetBounds(IntPtr pLib, out int left, out int top, out int right, out int bottom, int options);
        /// <summary>
        /// pixels is a buffer owned by the caller. imageWidth and imageHeight are ref, so they go
        /// in and can come back changed.
        /// </summary>
        [DllImport(Library)] internal static extern int STPadLib_SignatureSaveAsStreamEx(IntPtr pLib, int resolution, int width, int height, int penWidth, uint penColor, int options, IntPtr pixels, ref int imageWidth, ref int imageHeight);
        /// <summary>
        /// The data array passes as a pointer to its first element, or as null when the array is
        /// null. length is both read and written.
        /// </summary>
        [DllImport(Library)] internal static extern int STPadLib_SignatureGetSignData(IntPtr pLib, byte[] data, ref int length);
        /// <summary>
        /// customData, customLength and customBlocks only go in, while data and length follow the
        /// same ref pattern as GetSignData.
        /// </summary>
        [DllImport(Library)] internal static extern int STPadLib_SignatureGetIsoData(IntPtr pLib, int options, byte[] customData, int customLength, int customBlocks, byte[] data, ref int length);

        //-----------------------------------------------------------------
        // Sensor
        //-----------------------------------------------------------------

        [DllImport(Library)] internal static extern int STPadLib_SensorGetSampleRateMode(IntPtr pLib);
        [DllImport(Library)] internal static extern int STPadLib_SensorSetSampleRateMode(IntPtr pLib, int mode);
        /// <summary>
        /// The waits and options are plain ints. A test that starts the timer with 100, 100 and the
        /// event option later receives a SensorTimeoutOccured event.
        /// </summary>
        [DllImport(Library)] internal static extern int STPadLib_SensorStartTimer(IntPtr pLib, int waitBeforeAction, int waitAfterAction, int options);
        [DllImport(Library)] internal static extern int STPadLib_SensorStopTimer(IntPtr pLib);
        [DllImport(Library)] internal static extern int STPadLib_SensorSetScrollArea(IntPtr pLib, int left, int top, int width, int height);
        [DllImport(Library)] internal static extern int STPadLib_SensorSetPenScrollingEnabled(IntPtr pLib, bool enable);
        [DllImport(Library)] internal static extern int STPadLib_SensorSetSignRect(IntPtr pLib, int left, int top, int width, int height);
        [DllImport(Library)] internal static extern int STPadLib_SensorClearSignRect(IntPtr pLib);
        /// <summary>
        /// The tests read the int result as the hotspot id that the pressed event later reports.
        /// </summary>
        [DllImport(Library)] internal static extern int STPadLib_SensorAddHotSpot(IntPtr pLib, int left, int top, int width, int height, int scrollOption);
        [DllImport(Library)] internal static extern int STPadLib_SensorClearHotSpots(IntPtr pLib);
        [DllImport(Library)] internal static extern int STPadLib_SensorSetHotspotMode(IntPtr pLib, int mode, int hotSpotId);

        //-----------------------------------------------------------------
        // RSA
        //-----------------------------------------------------------------

        [DllImport(Library)] internal static extern int STPadLib_RSAGenerateSigningCert(IntPtr pLib, int keyLen, int validity, string devicePassword);
        /// <summary>
        /// The certificate comes as a string or as bytes with a length, and its password and the
        /// device password follow as further ANSI strings.
        /// </summary>
        [DllImport(Library)] internal static extern int STPadLib_RSASetSigningCert(IntPtr pLib, string cert, byte[] certData, int certLength, string password, string devicePassword);
        [DllImport(Library)] internal static extern int STPadLib_RSASaveSigningCert(IntPtr pLib, int type, string path, byte[] data, ref int length);
        [DllImport(Library)] internal static extern int STPadLib_RSASetHash(IntPtr pLib, byte[] data, int length, int algorithm, int options);
        /// <summary>
        /// hash and length follow the byte-array and ref-length pattern: the library reads length
        /// and writes it back.
        /// </summary>
        [DllImport(Library)] internal static extern int STPadLib_RSACreateDisplayHash(IntPtr pLib, int algorithm, int source, byte[] hash, ref int length);
        /// <summary>
        /// Takes image bytes with their length and a uint background colour, and fills a
        /// caller-owned pixel buffer whose width and height are ref.
        /// </summary>
        [DllImport(Library)] internal static extern int STPadLib_RSACreateHashedImage(IntPtr pLib, byte[] image, int imageLength, uint backColor, int modelType, IntPtr pixels, ref int width, ref int height);
        [DllImport(Library)] internal static extern int STPadLib_RSASign(IntPtr pLib, int scheme, int hashValue, int options, byte[] signature, ref int length);
        [DllImport(Library)] internal static extern int STPadLib_RSASetEncryptionCert(IntPtr pLib, string cert, byte[] certData, int certLength, string devicePassword);
        [DllImport(Library)] internal static extern int STPadLib_RSAGetEncryptionCertId(IntPtr pLib, StringBuilder id, int size);
        [DllImport(Library)] internal static extern int STPadLib_RSAGetSignData(IntPtr pLib, int options, byte[] data, ref int length);
        /// <summary>
        /// encrypted and data are both byte arrays. extraData and length are ref, so each is read
        /// by the library and can come back changed.
        /// </summary>
        [DllImport(Library)] internal static extern int STPadLib_RSADecryptSignData(IntPtr pLib, byte[] encrypted, int encryptedLength, string cert, byte[] certData, int certLength, string password, ref int extraData, byte[] data, ref int length);
    }
}
