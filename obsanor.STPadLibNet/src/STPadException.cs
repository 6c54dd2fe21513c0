/*
 * Exception that can carry an integer error code together with a message, or in place of one.
 */
using System;

namespace obsanor.STPadLibNet {
    public class STPadException : Exception {
        internal STPadException(string message, int nError) : base(message) {
            m_nError = nError;
        }

        internal STPadException(int nError) {
            m_nError = nError;
        }

        internal STPadException(string message, Exception inner) : base(message, inner) {}

        internal STPadException(string message) : base(message) {}

        internal STPadException() {}

        public int ErrorCode {
            get {
                return m_nError;
            }
        }

        /// <summary>
        /// ErrorCode returns 0 when a constructor that takes no code was used. The field is
        /// protected, so subclasses can set it.
        /// </summary>
        protected int m_nError = 0;
    }
}
