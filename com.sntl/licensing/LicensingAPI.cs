using System;
using com.sntl.licensing.Internal;

namespace com.sntl.licensing
{
    /// <summary>
    /// Represents core methods in Licensing API C-library. It wraps basic sntl_licensing_... APIs from Licensing RUNTIME API C-library.
    /// </summary>
    public class LicensingAPI
    {
        /// <summary>
        /// Chosen once in the static constructor. Every wrapper call goes through this instance.
        /// </summary>
        private static NativeLibraryInterface libInterface;

        internal static NativeLibraryInterface getInstance()
        {
            return LicensingAPI.libInterface;
        }

        static LicensingAPI()
        {
            // Identify 32-bit environment
            if (IntPtr.Size != 4) {
                LicensingAPI.libInterface = new NativeMethods64.NativeLibraryInterface64();
            } else {
                LicensingAPI.libInterface = new NativeMethods32.NativeLibraryInterface32();
            }
        }

        /// <summary>
        /// Deactivates the licensing API and uninitializes all resources used by it.
        /// </summary>
        public static void cleanup()
        {
            LicensingAPI.getInstance().native_sntl_licensing_cleanup();
        }

        /// <summary>
        /// Applies a custom attributes to the license state management unit.
        /// </summary>
        /// <param name="attribute">Represents net-level attributes and application configuration elements under a general scope.</param>
        public static void configure(Attribute attribute)
        {
            // A null attribute is passed as a zero pointer.
            IntPtr nativeAttributes = (attribute == null) ? IntPtr.Zero : attribute.getNativePointerReference();
            int status = LicensingAPI.getInstance().native_sntl_licensing_configure(nativeAttributes);

            if (status != 0)
            {
                // Configuration is not tied to a context, so the message comes from the static
                // lookup by code.
                throw new LicensingException(status, ApplicationContext.getStatusMessage(status));
            }
        }
    }
}
