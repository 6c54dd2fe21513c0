/*
 * Turns one integer bitmask into named boolean flags, one bit per property, from bit 0 up to bit
 * 16. The mask is set once at construction and never changes, so each getter only reads the same
 * stored value. Bits above 16 are stored, but no property reads them.
 */
using System.Runtime.InteropServices;

namespace obsanor.STPadLibNet
{
    public class PadCapabilities
    {
        /// <summary>
        /// Raw bitmask: when bit n is set, the getter that shifts by n returns true. For example, 5
        /// (binary 101) makes HasColorDisplay and SupportsVerticalScrolling true and HasBacklight
        /// false.
        /// </summary>
        private int _capabilities;

        /// <summary>
        /// The constructor is internal, so only code in this assembly can create an instance. The
        /// value is stored as given, with no check or masking.
        /// </summary>
        internal PadCapabilities(int capabilities)
        {
            _capabilities = capabilities;
        }

        public bool HasColorDisplay
        {
            // Marshals the bool as a one-byte value when the getter is called across interop.
            // Every other getter in this class has the same attribute.
            [return: MarshalAs(UnmanagedType.U1)]
            get
            {
                // Bit 0 needs no shift. The mask leaves 0 or 1, so comparing with zero is the
                // whole test.
                return (_capabilities & 1) > 0;
            }
        }

        public bool HasBacklight
        {
            [return: MarshalAs(UnmanagedType.U1)]
            get
            {
                // The shift moves bit 1 down to position 0 before the mask. A negative mask does
                // no harm, because only the lowest bit is kept.
                return ((_capabilities >> 1) & 1) > 0;
            }
        }

        public bool SupportsVerticalScrolling
        {
            [return: MarshalAs(UnmanagedType.U1)]
            get
            {
                return ((_capabilities >> 2) & 1) > 0;
            }
        }

        public bool SupportsHorizontalScrolling
        {
            [return: MarshalAs(UnmanagedType.U1)]
            get
            {
                return ((_capabilities >> 3) & 1) > 0;
            }
        }

        public bool SupportsPenScrolling
        {
            [return: MarshalAs(UnmanagedType.U1)]
            get
            {
                return ((_capabilities >> 4) & 1) > 0;
            }
        }

        public bool SupportsServiceMenu
        {
            [return: MarshalAs(UnmanagedType.U1)]
            get
            {
                return ((_capabilities >> 5) & 1) > 0;
            }
        }

        public bool SupportsRSA
        {
            [return: MarshalAs(UnmanagedType.U1)]
            get
            {
                return ((_capabilities >> 6) & 1) > 0;
            }
        }

        public bool SupportsContentSigning
        {
            [return: MarshalAs(UnmanagedType.U1)]
            get
            {
                return ((_capabilities >> 7) & 1) > 0;
            }
        }

        public bool SupportsH2ContentSigning
        {
            [return: MarshalAs(UnmanagedType.U1)]
            get
            {
                return ((_capabilities >> 8) & 1) > 0;
            }
        }

        public bool CanGenerateSignKey
        {
            [return: MarshalAs(UnmanagedType.U1)]
            get
            {
                return ((_capabilities >> 9) & 1) > 0;
            }
        }

        public bool CanStoreSignKey
        {
            [return: MarshalAs(UnmanagedType.U1)]
            get
            {
                return ((_capabilities >> 10) & 1) > 0;
            }
        }

        public bool CanStoreEncryptKey
        {
            [return: MarshalAs(UnmanagedType.U1)]
            get
            {
                return ((_capabilities >> 11) & 1) > 0;
            }
        }

        public bool CanSignExternalHash
        {
            [return: MarshalAs(UnmanagedType.U1)]
            get
            {
                return ((_capabilities >> 12) & 1) > 0;
            }
        }

        public bool SupportsRSAPassword
        {
            [return: MarshalAs(UnmanagedType.U1)]
            get
            {
                return ((_capabilities >> 13) & 1) > 0;
            }
        }

        public bool SupportsSecureModePassword
        {
            [return: MarshalAs(UnmanagedType.U1)]
            get
            {
                return ((_capabilities >> 14) & 1) > 0;
            }
        }

        public bool Supports4096BitKeys
        {
            [return: MarshalAs(UnmanagedType.U1)]
            get
            {
                return ((_capabilities >> 15) & 1) > 0;
            }
        }

        public bool HasNFCReader
        {
            [return: MarshalAs(UnmanagedType.U1)]
            get
            {
                // Bit 16 is the highest bit read. With a mask of 65536, only this property returns
                // true.
                return ((_capabilities >> 16) & 1) > 0;
            }
        }
    }
}
