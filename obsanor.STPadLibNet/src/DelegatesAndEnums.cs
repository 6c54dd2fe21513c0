/*
 * Runs registered cleanup handlers when the application domain unloads or the process exits, and
 * declares the delegate and enumeration types that the library's public surface uses.
 * ModuleUninitializer is a lock-guarded stack of EventHandler delegates. Its static constructor
 * creates the single instance, which subscribes one method to both shutdown events. AddHandler
 * pushes handlers, and at shutdown they are invoked under the same lock. Most enums here are bit
 * flags that callers combine with bitwise OR.
 */
using System;
using System.Collections.Generic;
using System.Threading;
using System.Runtime.InteropServices; //needed for import dll

namespace obsanor.STPadLibNet {
    #region Module uninitializer
    /// <summary>
    /// Derives from the non-generic Stack, whose enumeration yields the most recently pushed item
    /// first, so handlers run in reverse order of registration.
    /// </summary>
    internal class ModuleUninitializer : System.Collections.Stack {
        // Methods
        [System.Security.SecuritySafeCritical]
        internal void AddHandler(EventHandler handler) {
            // The finally block releases the monitor only if Enter actually acquired it, which
            // stays correct even if an exception interrupts Enter.
            bool lockTaken = false;
            try {
                // Marks the following try block as a constrained execution region, so the finally
                // that releases the lock is prepared in advance.
                System.Runtime.CompilerServices.RuntimeHelpers.PrepareConstrainedRegions();
                Monitor.Enter(@lock, ref lockTaken);
                // Prepares the handler ahead of time so that calling it later during shutdown does
                // not first need JIT compilation.
                System.Runtime.CompilerServices.RuntimeHelpers.PrepareDelegate(handler);
                this.Push(handler);
            }
            finally {
                if (lockTaken) {
                    Monitor.Exit(@lock);
                }
            }
        }

        [System.Security.SecuritySafeCritical]
        private ModuleUninitializer() {
            // One delegate instance is attached to both events. Handlers are never popped after
            // running, so each of these events that fires runs the whole stack again.
            EventHandler singletonUninitializer = new EventHandler(this.SingletonDomainUnload);
            AppDomain.CurrentDomain.DomainUnload += singletonUninitializer;
            AppDomain.CurrentDomain.ProcessExit += singletonUninitializer;
        }

        [System.Runtime.ConstrainedExecution.PrePrepareMethod, System.Security.SecurityCritical]
        private void SingletonDomainUnload(object source, EventArgs arguments) {
            // Uses the same lock as AddHandler, so a registration that arrives during shutdown
            // waits until every handler has been called.
            lock (@lock) {            
                foreach (EventHandler handler in this) {
                    handler(source, arguments);
                }
            }
        }

        /// <summary>
        /// The lock object is assigned before the instance exists, so no caller can reach
        /// AddHandler while the lock is still null.
        /// </summary>
        [System.Security.SecurityCritical]
        static ModuleUninitializer()
        {
            @lock = new Object();
            _ModuleUninitializer = new ModuleUninitializer();
        }


        // Fields
        private static Object @lock;
        /// <summary>
        /// The single instance; other code registers cleanup through its AddHandler.
        /// </summary>
        internal static ModuleUninitializer _ModuleUninitializer;
    }
    #endregion


    #region Delegates
    /// <summary>
    /// Cdecl must match the calling convention of the native function pointer. A delegate handed to
    /// native code must stay referenced from managed code while it is registered, or the garbage
    /// collector may reclaim it.
    /// </summary>
    [UnmanagedFunctionPointer(CallingConvention.Cdecl)]
    public delegate void CallbackPtr(int nEvent, IntPtr pData, int nDataSize, IntPtr pCustomPar);


    /// <summary>
    /// Each handler type follows the sender/arguments event pattern and is paired with its own
    /// EventArgs type.
    /// </summary>
    public delegate void SignatureDataReceivedEventHandler(object sender, SignatureDataReceivedEventArgs e);
    public delegate void SensorHotSpotPressedEventHandler(object sender, SensorHotSpotPressedEventArgs e);
    public delegate void SensorTimeoutOccuredEventHandler(object sender, SensorTimeoutOccuredEventArgs e);
    public delegate void SliderPositionChangedEventHandler(object sender, SliderPositionChangedEventArgs e);
    public delegate void DisplayScrollPosChangedEventHandler(object sender, DisplayScrollPosChangedEventArgs e);
    public delegate void DeviceDisconnectedEventHandler(object sender, DeviceDisconnectedEventArgs e);
    #endregion


    #region Enums
    /// <summary>
    /// Members are distinct bits, so LittleEndian | PKCS7 gives 0x03.
    /// </summary>
    [Flags]
    public enum SignFlag
    {
        None          = 0x00,
        LittleEndian  = 0x01,       
        PKCS7         = 0x02,        
    }

    [Flags]
    public enum HashFlag
    {
        None          = 0x00,
        LittleEndian  = 0x01,       
        HashData      = 0x02,     
    }

    [Flags]
    public enum PdfFlag
    {
        None = 0x00,
        Cache = 0x01
    }

    public enum RSAScheme
    {
        NoOID = 0,
        /// <summary>
        /// NoHashOID has the same value, 0, as NoOID, so comparisons and switch cases treat them
        /// identically. The attribute only adds a compiler warning.
        /// </summary>
        [Obsolete("Please use NoOID")]
        NoHashOID = NoOID,
        PKCS1_V1_5 = 1,
        PSS = 2
    }

    /// <summary>
    /// Each member is a separate bit, so they can be combined. For example, Timestamp | DontCrop |
    /// AlignLeft is 0x01 + 0x08 + 0x10 = 0x19.
    /// </summary>
    [Flags]
    public enum SignatureImageFlag
    {
        None              = 0x00,
        Timestamp         = 0x01,
        BackImage         = 0x02,        
        ExcludeHotSpots   = 0x04,
        DontCrop          = 0x08,
        AlignLeft         = 0x10,
        AlignRight        = 0x20,
        AlignTop          = 0x40,
        AlignBottom       = 0x80,
        TimestampRelToImage = 0x100,
        DontSmooth          = 0x200,
        Smooth              = 0x400,
        OverlayImage        = 0x800,
        TransparentBack     = 0x1000,
        CurrentImages       = 0x2000,
        VariablePenWidth    = 0x4000
    }

    public enum CertType
    {
        Cert_DER  = 0x00,
        CSR_DER     
    }

    public enum HashAlgo
    {
        SHA1 = 0x00,
        SHA256,
        SHA512
    }

    /// <summary>
    /// Values are positional rather than sorted by frequency, so Hz280 is 3. Reordering the members
    /// would change the numbers sent to the device.
    /// </summary>
    public enum SampleRate
    {
        Hz125 = 0x00,
        Hz250,
        Hz500,
        Hz280,
    }
    public enum TimerOption
    {
        CallEvent = 0x0,
        CallCancelOrConfirm =0x1,
        CallCancel= 0x2
    }

    public enum TextAlignment
    {
        Left,
        Center,
        Right,
        LeftCenteredVertically,
        CenterCenteredVertically,
        RightCenteredVertically,
        LeftNoWrap,
        CenterNoWrap,
        RightNoWrap
    }

    [Flags]
    public enum TextFlag
    {
        None = 0x00,
        NoResize = 0x01
    }

    public enum MeasurementUnit
    {
        Pixels,
        Millimetres,
        Inches
    }

    /// <summary>
    /// Off is 0, so Yellow | Green = 0x03 sets both colours.
    /// </summary>
    [Flags]
    public enum LedColorFlag
    {
        Off    = 0x00,
        Yellow = 0x01,
        Green  = 0x02
    }

    public enum ScrollOption
    {
        ScrollDown,
        ScrollUp,
        ScrollRight,
        ScrollLeft,
        Scrollable
    }

    [Flags]
    public enum DisplayImageFlag
    {
        None = 0x00,
        ExcludeHotSpots = 0x01,
        CompleteBuffer = 0x02,
        CurrentTarget  = 0x04
    }

    public enum HashValue
    {
        Combination,
        Hash1,
        Hash2
    }

    [Flags]
    public enum SignDataDecryptFlag
    {
        None      = 0x00,
        Timestamp = 0x01,
        Serial    = 0x02,
        KeySource = 0x04,
        Firmware  = 0x08,
        Hash1     = 0x10,
        Hash2     = 0x20,
        /// <summary>
        /// All = 0x01 + 0x02 + 0x04 + 0x08 + 0x10 + 0x20 = 0x3F, which covers every bit defined
        /// above it.
        /// </summary>
        All = (Timestamp | Hash1 | Hash2 | Firmware | KeySource | Serial)
    }

    [Flags]
    public enum SignDataGetFlag
    {
        None = 0x00,
        Uncompressed = 0x01
    }

    public enum SignatureBoundsOption
    {
        DisplayRelative,
        SignRectRelative
    }
    
    /// <summary>
    /// ForegroundBuffer is 0, and the following members count up implicitly to Reserved11 = 13.
    /// Inserting a member before Reserved11 would shift all later numbers.
    /// </summary>
    public enum DisplayTarget
    {
        ForegroundBuffer = 0,
        BackgroundBuffer,
        OverlayBuffer,
        Reserved1,
        Reserved2,
        Reserved3,
        Reserved4,
        Reserved5,
        Reserved6,
        Reserved7,
        Reserved8,
        Reserved9,
        Reserved10,
        Reserved11,
        /// <summary>
        /// The negative values and 1000 are set explicitly, so they cannot collide with the
        /// sequential buffer indices 0 to 13.
        /// </summary>
        NewStandardStore = -1,
        NewLargeStore    = -2,
        DisplayHashBuffer = 1000
    }

    public enum HotSpotMode
    {
        Inactive,
        Active,
        InvertOff
    }

    public enum EraseOption
    {
        Complete,
        Signature
    }

    [Flags]
    public enum IsoDataFlag
    {
        None = 0x00,
        Extended = 0x01
    }

    public enum MirrorMode
    {
        Nothing,
        Signature,
        Everything,
        SignRect,
        EverythingActiveHotSpots
    }

    public enum BacklightMode
    {
        Off,
        On,
        Medium,
        Maximum
    }

    /// <summary>
    /// Implicit values run from 0 to 3 in declaration order.
    /// </summary>
    public enum NFCMode
    {
        Off,
        On,
        PermanentlyOff,
        PermanentlyOn
    }

    #endregion
}
