/*
 * Builds a native identity from an optional application context and attribute, exposes it as a
 * string through serialize, and frees the native object on disposal. A null context or attribute
 * is passed to the native constructor as IntPtr.Zero. Every failure raises a LicensingException
 * whose message comes from the static getStatusMessage lookup by status code, not from a context's
 * last status.
 */
using System;
using com.sntl.utility;

namespace com.sntl.licensing
{
    /// <summary>
    /// Represents identity of entity protected by Sentinel RMS Licensing system. It wraps sntl_licensing_identity_t and related operations from Licensing RUNTIME API C-library.
    /// </summary>
    public class Identity : IDisposable
    {
        private bool isDisposed = false;

        private IntPtr nativeIdentity = IntPtr.Zero;

        public Identity(ApplicationContext appCtx, Attribute attribute)
        {
            IntPtr nativeAttribute = (attribute == null) ? IntPtr.Zero : attribute.getNativePointerReference();
            IntPtr nativeAppContext = (appCtx == null) ? IntPtr.Zero : appCtx.getNativePointerReference();

            int status = LicensingAPI.getInstance().native_sntl_licensing_identity_new(nativeAppContext, nativeAttribute, ref this.nativeIdentity);

            if (status != 0)
            {
                throw new LicensingException(status, ApplicationContext.getStatusMessage(status));
            }
        }

        public String serialize()
        {
            IntPtr pszOutput = IntPtr.Zero;

            // The native side allocates the output buffer. On success it is copied into a managed
            // string and then released with native_sntl_licensing_free. A zero pointer yields
            // null.
            int status = LicensingAPI.getInstance().native_sntl_licensing_identity_serialize(this.nativeIdentity, ref pszOutput);

            if (status != 0)
            {
                throw new LicensingException(status, ApplicationContext.getStatusMessage(status));
            }

            String result = CustomUTF8Marshal.byteBufferToString(pszOutput);
            LicensingAPI.getInstance().native_sntl_licensing_free(pszOutput);

            return result;
        }

        protected void Dispose(bool disposing)
        {
            if (isDisposed)
            {
                return;
            }

            // The disposing flag is not consulted, so explicit Dispose and the finalizer take the
            // same path.
            if (this.nativeIdentity != IntPtr.Zero)
            {
                LicensingAPI.getInstance().native_sntl_licensing_identity_delete(this.nativeIdentity);
                this.nativeIdentity = IntPtr.Zero;
            }

            isDisposed = true;
        }

        public void Dispose()
        {
            this.Dispose(true);
            GC.SuppressFinalize(this);
        }

        ~Identity()
        {
            this.Dispose(false);
        }
    }
}
