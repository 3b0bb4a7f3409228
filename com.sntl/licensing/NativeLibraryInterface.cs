/*
 * Declares the licensing runtime's entry points as abstract methods, so callers reach them through
 * one binding chosen at run time. Creating calls return an int and hand the new handle back
 * through a ref IntPtr. Attribute, application context and identity handles each have a matching
 * delete that returns nothing.
 */
using System;

namespace com.sntl.licensing
{
    /// <summary>
    /// The licensing runtime's C entry points as the wrapper calls them. LicensingAPI picks the
    /// binding for the process's pointer size.
    /// </summary>
    internal abstract class NativeLibraryInterface
    {
        public abstract int native_sntl_licensing_attr_new(ref IntPtr attr);
        /// <summary>
        /// The key goes as a managed string but the value only as a raw pointer, so a caller must
        /// already hold the value in native memory.
        /// </summary>
        public abstract int native_sntl_licensing_attr_set(IntPtr attr, String key, IntPtr value);
        public abstract void native_sntl_licensing_attr_delete(IntPtr attr);
        public abstract int native_sntl_licensing_app_context_new(UInt32 vendorId, IntPtr attr, ref IntPtr appContext);
        public abstract void native_sntl_licensing_app_context_delete(IntPtr appContext);
        public abstract int native_sntl_licensing_identity_new(IntPtr appContext, IntPtr attr, ref IntPtr identity);
        public abstract int native_sntl_licensing_identity_serialize(IntPtr identity, ref IntPtr output);
        public abstract void native_sntl_licensing_identity_delete(IntPtr identity);
        public abstract int native_sntl_licensing_transfer(IntPtr appContext, IntPtr action, IntPtr scope, IntPtr attr, String recipient, ref IntPtr output);
        public abstract int native_sntl_licensing_install(IntPtr appContext, String installData, IntPtr attr, ref IntPtr output);
        public abstract int native_sntl_licensing_uninstall(IntPtr appContext, IntPtr uninstallData, ref IntPtr output);
        public abstract int native_sntl_licensing_get_info(IntPtr appContext, IntPtr scope, String query, ref IntPtr output);
        /// <summary>
        /// Unlike every other entry, this one takes the managed ApplicationContext and callback
        /// object instead of native handles.
        /// </summary>
        public abstract int native_sntl_licensing_register_callback(ApplicationContext appContext, String type, ApplicationContext.ICallback callback);
        public abstract int native_sntl_licensing_configure(IntPtr attr);
        public abstract void native_sntl_licensing_cleanup();
        public abstract void native_sntl_licensing_free(IntPtr buffer);
    }
}
