/*
 * Wraps a native attribute handle. The constructor asks the native library to allocate it and
 * throws a LicensingException with a status message on failure. set stores string key/value pairs
 * on the handle, and Dispose or the finalizer releases it once. Other calls read the handle
 * through getNativePointerReference and pass it to native functions; after disposal it returns
 * IntPtr.Zero, which callers pass on exactly as they do for a null attribute.
 */
using System;
using System.Runtime.InteropServices;
using com.sntl.utility;

namespace com.sntl.licensing
{
    /// <summary>
    /// Specifies net-level attributes and application configuration elements under a general scope. It wraps sntl_licensing_attr_t and related operations from Licensing RUNTIME API C-library.
    /// </summary>
    public class Attribute : IDisposable
    {
        private bool isDisposed = false;
        private IntPtr nativeAttribute = IntPtr.Zero;

        public Attribute()
        {
            int status = LicensingAPI.getInstance().native_sntl_licensing_attr_new(ref this.nativeAttribute);

            if (status != 0)
            {
                throw new LicensingException(status, ApplicationContext.getStatusMessage(status));
            }
        }

        public IntPtr getNativePointerReference()
        {
            return this.nativeAttribute;
        }

        public void set(String key, String value)
        {
            // The value is copied into unmanaged memory as null-terminated UTF-8, or becomes
            // IntPtr.Zero when null. It is freed before the status check, so nothing leaks when
            // the call fails.
            IntPtr valuePtr = CustomUTF8Marshal.stringToByteBuffer(value);
            int status = LicensingAPI.getInstance().native_sntl_licensing_attr_set(this.nativeAttribute, key, valuePtr);

            // Freeup memory
            Marshal.FreeHGlobal(valuePtr);

            if (status != 0)
            {
                throw new LicensingException(status, ApplicationContext.getStatusMessage(status));
            }
        }

        ~Attribute()
        {
            this.Dispose(false);
        }

        protected void Dispose(bool disposing)
        {
            if (isDisposed)
            {
                return;
            }

            // Zeroing the handle and setting isDisposed keep the native delete from running twice.
            if (this.nativeAttribute != IntPtr.Zero)
            {
                LicensingAPI.getInstance().native_sntl_licensing_attr_delete(this.nativeAttribute);
                this.nativeAttribute = IntPtr.Zero;
            }

            isDisposed = true;
        }

        public void Dispose()
        {
            this.Dispose(true);
            GC.SuppressFinalize(this);
        }
    }
}
