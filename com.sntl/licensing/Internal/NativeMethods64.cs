/*
 * Declares the same licensing entry points against the x64 library and wraps them in
 * NativeLibraryInterface64, a forwarding-only subclass of NativeLibraryInterface. Code that holds
 * the base type reaches the 64-bit build through it without naming it. Arguments and int results
 * pass straight through, except at callback registration, where an ApplicationContext becomes its
 * native pointer and null becomes IntPtr.Zero. Strings are marshalled as ANSI copies, while
 * handles, scopes and outputs stay opaque IntPtr values. No field or cached handle lives here, so
 * every call depends only on its arguments.
 */
using System;
using System.Runtime.InteropServices;

namespace com.sntl.licensing.Internal
{
    /// <summary>
    /// The licensing runtime's entry points in its 64-bit library.
    /// </summary>
    internal static class NativeMethods64
    {
        /// <summary>
        /// This bare name is looked up through the platform's search order on the first call that
        /// needs it. Windows appends ".dll", and a library that cannot be found raises
        /// DllNotFoundException at that call.
        /// </summary>
        private const string Library = "sntl_licensing_x64";

        /// <summary>
        /// On x64 there is a single native calling convention, so Cdecl is ignored there. It only
        /// keeps these declarations in step with the x86 ones. The handle written by the runtime
        /// returns through the ref argument.
        /// </summary>
        [DllImport(Library, CallingConvention = CallingConvention.Cdecl)] private static extern int sntl_licensing_attr_new(ref IntPtr attr);
        /// <summary>
        /// The key is copied to a null-terminated ANSI string just for the call, so characters
        /// outside the ANSI code page do not survive. value crosses unchanged as a pointer.
        /// </summary>
        [DllImport(Library, CallingConvention = CallingConvention.Cdecl)] private static extern int sntl_licensing_attr_set(IntPtr attr, [MarshalAs(UnmanagedType.LPStr)] String key, IntPtr value);
        [DllImport(Library, CallingConvention = CallingConvention.Cdecl)] private static extern void sntl_licensing_attr_delete(IntPtr attr);
        /// <summary>
        /// The unsigned vendorId and the attribute handle go in, and the context handle comes out
        /// through the ref argument.
        /// </summary>
        [DllImport(Library, CallingConvention = CallingConvention.Cdecl)] private static extern int sntl_licensing_app_context_new(UInt32 vendorId, IntPtr attr, ref IntPtr appContext);
        [DllImport(Library, CallingConvention = CallingConvention.Cdecl)] private static extern void sntl_licensing_app_context_delete(IntPtr appContext);
        [DllImport(Library, CallingConvention = CallingConvention.Cdecl)] private static extern int sntl_licensing_identity_new(IntPtr appContext, IntPtr attr, ref IntPtr identity);
        [DllImport(Library, CallingConvention = CallingConvention.Cdecl)] private static extern int sntl_licensing_identity_serialize(IntPtr identity, ref IntPtr output);
        [DllImport(Library, CallingConvention = CallingConvention.Cdecl)] private static extern void sntl_licensing_identity_delete(IntPtr identity);
        [DllImport(Library, CallingConvention = CallingConvention.Cdecl)] private static extern int sntl_licensing_transfer(IntPtr appContext, IntPtr action, IntPtr scope, IntPtr attr, [MarshalAs(UnmanagedType.LPStr)] String recipient, ref IntPtr output);
        /// <summary>
        /// installData is the only argument copied as an ANSI string. The attribute handle and the
        /// output pointer pass through untouched.
        /// </summary>
        [DllImport(Library, CallingConvention = CallingConvention.Cdecl)] private static extern int sntl_licensing_install(IntPtr appContext, [MarshalAs(UnmanagedType.LPStr)] String installData, IntPtr attr, ref IntPtr output);
        [DllImport(Library, CallingConvention = CallingConvention.Cdecl)] private static extern int sntl_licensing_uninstall(IntPtr appContext, IntPtr uninstallData, ref IntPtr output);
        [DllImport(Library, CallingConvention = CallingConvention.Cdecl)] private static extern int sntl_licensing_get_info(IntPtr appContext, IntPtr scope, [MarshalAs(UnmanagedType.LPStr)] String query, ref IntPtr output);
        [DllImport(Library, CallingConvention = CallingConvention.Cdecl)] private static extern int sntl_licensing_register_callback(IntPtr appContext, [MarshalAs(UnmanagedType.LPStr)] String type, ApplicationContext.ICallback callback);
        [DllImport(Library, CallingConvention = CallingConvention.Cdecl)] private static extern int sntl_licensing_configure(IntPtr attr);
        [DllImport(Library, CallingConvention = CallingConvention.Cdecl)] private static extern void sntl_licensing_cleanup();
        /// <summary>
        /// Takes a native buffer back by pointer. No wrapper calls it for the caller, so outputs
        /// are released only when the caller passes them here.
        /// </summary>
        [DllImport(Library, CallingConvention = CallingConvention.Cdecl)] private static extern void sntl_licensing_free(IntPtr buffer);

        /// <summary>
        /// Each override calls the private import that shares its name, so the extern declarations
        /// stay private while the base type stays the entry point callers use.
        /// </summary>
        internal class NativeLibraryInterface64 : NativeLibraryInterface
        {
            public override int native_sntl_licensing_attr_new(ref IntPtr attr) { return sntl_licensing_attr_new(ref attr); }
            public override int native_sntl_licensing_attr_set(IntPtr attr, String key, IntPtr value) { return sntl_licensing_attr_set(attr, key, value); }
            public override void native_sntl_licensing_attr_delete(IntPtr attr) { sntl_licensing_attr_delete(attr); }
            public override int native_sntl_licensing_app_context_new(UInt32 vendorId, IntPtr attr, ref IntPtr appContext) { return sntl_licensing_app_context_new(vendorId, attr, ref appContext); }
            public override void native_sntl_licensing_app_context_delete(IntPtr appContext) { sntl_licensing_app_context_delete(appContext); }
            public override int native_sntl_licensing_identity_new(IntPtr appContext, IntPtr attr, ref IntPtr identity) { return sntl_licensing_identity_new(appContext, attr, ref identity); }
            public override int native_sntl_licensing_identity_serialize(IntPtr identity, ref IntPtr output) { return sntl_licensing_identity_serialize(identity, ref output); }
            public override void native_sntl_licensing_identity_delete(IntPtr identity) { sntl_licensing_identity_delete(identity); }
            public override int native_sntl_licensing_transfer(IntPtr appContext, IntPtr action, IntPtr scope, IntPtr attr, String recipient, ref IntPtr output) { return sntl_licensing_transfer(appContext, action, scope, attr, recipient, ref output); }
            public override int native_sntl_licensing_install(IntPtr appContext, String installData, IntPtr attr, ref IntPtr output) { return sntl_licensing_install(appContext, installData, attr, ref output); }
            public override int native_sntl_licensing_uninstall(IntPtr appContext, IntPtr uninstallData, ref IntPtr output) { return sntl_licensing_uninstall(appContext, uninstallData, ref output); }
            public override int native_sntl_licensing_get_info(IntPtr appContext, IntPtr scope, String query, ref IntPtr output) { return sntl_licensing_get_info(appContext, scope, query, ref output); }
            // The runtime keeps the callback's function pointer for the context's native handle.
            public override int native_sntl_licensing_register_callback(ApplicationContext appContext, String type, ApplicationContext.ICallback callback) { return sntl_licensing_register_callback((appContext == null) ? IntPtr.Zero : appContext.getNativePointerReference(), type, callback); }
            /// <summary>
            /// From here down, the wrappers forward their IntPtr arguments as given, without the
            /// null-to-zero mapping that the callback registration applies.
            /// </summary>
            public override int native_sntl_licensing_configure(IntPtr attr) { return sntl_licensing_configure(attr); }
            public override void native_sntl_licensing_cleanup() { sntl_licensing_cleanup(); }
            public override void native_sntl_licensing_free(IntPtr buffer) { sntl_licensing_free(buffer); }
        }
    }
}
