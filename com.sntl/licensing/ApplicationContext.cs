using System;
using System.Runtime.InteropServices;
using com.sntl.utility;

namespace com.sntl.licensing
{
    /// <summary>
    /// Specifies the access to an application and its properties. It is specific to version and type of authentication. 
    /// An application vendor defines the application context for his product using the Sentinel RMS License Generation API.
    /// 
    /// The Sentinel RMS Run-time environment confirms whether the current application context provided by the application vendor 
    /// meets the rules set by the application vendor in his product's application context. The rules are defined using the 
    /// Sentinel RMS License Generation API.
    /// 
    /// An application context object is bound to a single thread, though multiple application context objects can be created and active 
    /// at the same time. 
    /// </summary>
    public class ApplicationContext : IDisposable
    {
        /// <summary>
        /// Error message returned when the last status details could not be retrieved from lower layer.
        /// </summary>
        static private string fallbackMessage = "<?xml version=\"1.0\" encoding=\"UTF-8\" standalone=\"no\"?>\n" +
                                            "<sentinelInfo>\n" +
                                            "  <status>\n" +
                                            "    <statusCode>{0}</statusCode>\n" +
                                            "    <statusMessage>Failure ({1}) observed while getting status message from Native APIs.</statusMessage>\n" +
                                            "  </status>\n" +
                                            "</sentinelInfo>\n";

        /// <summary>
        /// Delegate interface for callback
        /// </summary>
        /// <param name="input">XML input</param>
        /// <param name="output">XML output</param>
        /// <param name="size">Size of the output</param>
        /// <returns></returns>
        [UnmanagedFunctionPointer(CallingConvention.Cdecl)]
        public delegate long ICallback(String input, IntPtr output, ref UInt32 size);

        /// <summary>
        /// Guards Dispose(bool) so the native context is deleted at most once, whether cleanup
        /// comes from Dispose or from the finalizer.
        /// </summary>
        private bool isDisposed = false;

        /// <summary>
        /// Creates a context using the default vendor identifier and no custom attributes.
        /// </summary>
        public ApplicationContext() : this(0, null)
        {
        }

        /// <summary>
        /// Creates a application context with identifier. The application context level configurations for the application vendor can be bound to these objects.
        /// </summary>
        /// <param name="vendorId">The unique identifier for the vendor, which will use these licensing APIs.</param>
        public ApplicationContext(UInt32 vendorId) : this(vendorId, null)
        {

        }

        /// <summary>
        /// Creates a context using specified attribute object.
        /// </summary>
        /// <param name="attribute">Instance of class com.sntl.licensing.Attribute</param>
        public ApplicationContext(Attribute attribute) : this(0, attribute)
        {

        }

        /// <summary>
        /// Handle owned by this object. The native constructor fills it through ref. It is reset to
        /// zero on dispose, so callers must not keep copies from getNativePointerReference past
        /// Dispose.
        /// </summary>
        private IntPtr nativeAppContext = IntPtr.Zero;

        /// <summary>
        /// Creates an application context with identifier and custom attributes. The application context configurations for the application vendor can be bound to these objects.
        /// </summary>
        /// <param name="vendorId">The unique identifier for the vendor, which will use these licensing APIs.</param>
        /// <param name="attribute">Custom attributes, which can be used to change default behavior of licensing APIs.</param>
        public ApplicationContext(UInt32 vendorId, Attribute attribute)
        {
            // A null attribute is passed to the runtime as a zero pointer.
            IntPtr attributePtr = (attribute == null) ? IntPtr.Zero : attribute.getNativePointerReference();

            int status = LicensingAPI.getInstance().native_sntl_licensing_app_context_new(vendorId, attributePtr, ref this.nativeAppContext);

            if (status != 0)
            {
                // No context handle exists on failure, so the message is looked up statically by
                // code rather than from this context's last status.
                throw new LicensingException(status, ApplicationContext.getStatusMessage(status));
            }
        }

        /// <summary>
        /// Returns the raw handle without transferring ownership. It is zero after Dispose.
        /// </summary>
        public IntPtr getNativePointerReference()
        {
            return this.nativeAppContext;
        }

        #region Licensing API

        /// <summary>
        /// Acquire a feature. It checks whether licensable items granted to the current machine contain the feature being acquired. If then it is given to the requestor.
        /// </summary>
        /// <param name="action">Feature action name.</param>
        /// <returns>XML string containing result of the transfer operation.</returns>
        public String transfer(String action)
        {
            // The null scope reaches native code as a zero pointer, because stringToByteBuffer
            // maps null to IntPtr.Zero.
            return this.transfer(action, null, null, null);
        }

        /// <summary>
        /// Acquire a feature. The licensee retrieves names of the machine(s) containing the request scope. It connects to a network node and requests for the features within the specified scope.
        /// </summary>
        /// <param name="action">Feature action name.</param>
        /// <param name="scope">Scope name.</param>
        /// <param name="attribute">Instance of class com.sntl.licensing.Attribute</param>
        /// <param name="recipient">The expected recipient (the machine that will receive transferred license).</param>
        /// <returns>XML string containing result of the transfer operation.</returns>
        public String transfer(String action, String scope, Attribute attribute, String recipient)
        {
            IntPtr nativePtrAttributes = (attribute == null) ? IntPtr.Zero : attribute.getNativePointerReference();
            // Both buffers come from AllocHGlobal and must be released with FreeHGlobal once the
            // native call returns.
            IntPtr scopePtr = CustomUTF8Marshal.stringToByteBuffer(scope);
            IntPtr actionPtr = CustomUTF8Marshal.stringToByteBuffer(action);

            IntPtr licenseOutput = IntPtr.Zero;
            int status = LicensingAPI.getInstance().native_sntl_licensing_transfer(this.nativeAppContext, actionPtr, scopePtr, nativePtrAttributes, recipient, ref licenseOutput);

            // Freeup memory
            Marshal.FreeHGlobal(scopePtr);
            // Freed before the status check, so the failure path releases them too.
            Marshal.FreeHGlobal(actionPtr);

            if (status != 0)
            {
                // The last status is queried right after the failing call, while it still
                // describes that call.
                throw new LicensingException(status, this.getLastStatusMessage(status));
            }

            // The result is copied into a managed string before the runtime-owned buffer is
            // released. Runtime output goes to native_sntl_licensing_free, not FreeHGlobal.
            String result = CustomUTF8Marshal.byteBufferToString(licenseOutput);
            LicensingAPI.getInstance().native_sntl_licensing_free(licenseOutput);

            return result;
        }

        /// <summary>
        /// Applies a floating license grant on the local machine. Only offline grants are supported.
        /// </summary>
        /// <param name="installData">XML string containing all licenses for offline activation.</param>
        public void install(String installData)
        {
            // The confirmation XML returned by the two-argument overload is discarded here.
            this.install(installData, null);
        }

        /// <summary>
        /// Applies a floating license grant on the local machine using custom attributes. Only offline grants are supported.
        /// </summary>
        /// <param name="installData">XML string containing all licenses for offline activation.</param>
        /// <param name="attribute">Custom configurations for APIs.</param>
        /// <returns>XML string containing a confirmation that an installation was performed.</returns>
        public String install(String installData, Attribute attribute)
        {
            IntPtr licenseOutput = IntPtr.Zero;
            IntPtr nativePtrAttributes = (attribute == null) ? IntPtr.Zero : attribute.getNativePointerReference();

            int status = LicensingAPI.getInstance().native_sntl_licensing_install(this.nativeAppContext, installData, nativePtrAttributes, ref licenseOutput);

            if (status != 0)
            {
                throw new LicensingException(status, this.getLastStatusMessage(status));
            }

            String result = CustomUTF8Marshal.byteBufferToString(licenseOutput);
            LicensingAPI.getInstance().native_sntl_licensing_free(licenseOutput);

            return result;
        }

        /// <summary>
        /// Uninstalls floating license grant from the local machine that are created by "install" API. Only offline grants are supported.
        /// </summary>
        /// <param name="uninstallData">XML string containing license IDs to return.</param>
        /// <returns>XML string containing a confirmation that an un-installation was performed.</returns>
        public String uninstall(String uninstallData)
        {
            IntPtr licenseOutput = IntPtr.Zero;

            // A null uninstallData becomes a zero pointer. The buffer is freed right after the
            // call, before the status check.
            IntPtr uninstallDataPtr = CustomUTF8Marshal.stringToByteBuffer(uninstallData);

            int status = LicensingAPI.getInstance().native_sntl_licensing_uninstall(this.nativeAppContext, uninstallDataPtr, ref licenseOutput);

            // Freeup memory
            Marshal.FreeHGlobal(uninstallDataPtr);

            if (status != 0)
            {
                throw new LicensingException(status, this.getLastStatusMessage(status));
            }

            String result = CustomUTF8Marshal.byteBufferToString(licenseOutput);
            LicensingAPI.getInstance().native_sntl_licensing_free(licenseOutput);

            return result;
        }

        /// <summary>
        /// Queries for information from Sentinel RMS Licensing Runtime and get the description for a feature or process information. 
        /// It uses the current feature details in client application to retrieve information.
        /// </summary>
        /// <param name="scope">Scope name.</param>
        /// <param name="query">Query specification of the information required.</param>
        /// <returns>XML string containing result of the query.</returns>
        public String getInfo(String scope, String query)
        {
            IntPtr outputPtr = IntPtr.Zero;

            IntPtr scopePtr = CustomUTF8Marshal.stringToByteBuffer(scope);

            // Only scope is converted to a UTF-8 buffer here; query is passed as a managed string.
            int status = LicensingAPI.getInstance().native_sntl_licensing_get_info(this.nativeAppContext, scopePtr, query, ref outputPtr);

            // Freeup memory
            Marshal.FreeHGlobal(scopePtr);

            if (status != 0)
            {
                throw new LicensingException(status, this.getLastStatusMessage(status));
            }

            String result = CustomUTF8Marshal.byteBufferToString(outputPtr);
            LicensingAPI.getInstance().native_sntl_licensing_free(outputPtr);

            return result;
        }

        /// <summary>
        /// Register callbacks for pre-determined events in Sentinel RMS Licensing Runtime.
        /// </summary>
        /// <param name="appCtx">The application context</param>
        /// <param name="type">Type name of the event for which to register new callback.</param>
        /// <param name="callBackFn">Callback function pointer.</param>
        public static void registerCallback(ApplicationContext appCtx, String type, ApplicationContext.ICallback callBackFn)
        {
            // The runtime receives a function pointer, not a managed reference. The caller must
            // keep callBackFn referenced for as long as the runtime may invoke it, or the delegate
            // can be collected.
            int status = LicensingAPI.getInstance().native_sntl_licensing_register_callback(appCtx, type, callBackFn);

            if (status != 0)
            {
                // With no context there is no last status to read, so the message falls back to
                // the static lookup by code.
                throw new LicensingException(status, (appCtx == null) ? ApplicationContext.getStatusMessage(status) : appCtx.getLastStatusMessage(status));
            }
        }

        #endregion

        /// <summary>
        /// Gets a human-readable status message corresponding to the most-recent operation on the application context.
        /// </summary>
        /// <param name="statusCode">Status code.</param>
        /// <returns>XML string containing status message.</returns>
        protected internal String getLastStatusMessage(int statusCode)
        {
            // Asks this context for details of its most recent status rather than for a given
            // code.
            String query = "<sentinelQuery query=\"lastStatusInfo\" version=\"1.0\"/>";
            IntPtr outputPtr = IntPtr.Zero;

            IntPtr scopePtr = CustomUTF8Marshal.stringToByteBuffer("<sentinelScope/>");

            // This lookup itself can overwrite the context's last status, so call it only once per
            // failure.
            int status = LicensingAPI.getInstance().native_sntl_licensing_get_info(this.nativeAppContext, scopePtr, query, ref outputPtr);

            // Freeup memory
            Marshal.FreeHGlobal(scopePtr);

            if (status != 0)
            {
                // Never throws, so it is usable while building an exception. Example: statusCode 5
                // with lookup failure 7 gives statusCode 5 and the text "Failure (7) observed…".
                return String.Format(fallbackMessage, statusCode, status);
            }

            String result = CustomUTF8Marshal.byteBufferToString(outputPtr);
            LicensingAPI.getInstance().native_sntl_licensing_free(outputPtr);

            return result;
        }

        /// <summary>
        /// Gets a human-readable status message corresponding to specified status code.
        /// </summary>
        /// <param name="statusCode">Status code.</param>
        /// <returns>XML string containing status message.</returns>
        protected internal static String getStatusMessage(int statusCode)
        {
            // Static lookup used when no context handle is available. The code travels inside the
            // scope XML.
            String query = "<sentinelQuery query=\"statusInfo\" version=\"1.0\"/>";

            String input = "<?xml version=\"1.0\" encoding=\"UTF-8\"?>" +
                            "<sentinelScope>" +
                            " <statusCode>" + statusCode + "</statusCode>" +
                            "</sentinelScope>";

            IntPtr output = IntPtr.Zero;
            IntPtr bufferPtr = CustomUTF8Marshal.stringToByteBuffer(input);
            // A zero context handle is passed, so this works before any context exists or after
            // context creation failed.
            int status = LicensingAPI.getInstance().native_sntl_licensing_get_info(IntPtr.Zero, bufferPtr, query, ref output);

            // Freeup memory
            Marshal.FreeHGlobal(bufferPtr);

            if (status != 0)
            {
                // Same fallback as getLastStatusMessage: the original code plus the lookup's own
                // failure code.
                return String.Format(fallbackMessage, statusCode, status);
            }

            String result = CustomUTF8Marshal.byteBufferToString(output);
            LicensingAPI.getInstance().native_sntl_licensing_free(output);

            return result;
        }

        /// <summary>
        /// Behaves the same from Dispose and from the finalizer. Zeroing the handle and setting
        /// isDisposed keep a second call from deleting again.
        /// </summary>
        protected void Dispose(bool disposing)
        {
            if (isDisposed)
            {
                return;
            }

            if (this.nativeAppContext != IntPtr.Zero)
            {
                LicensingAPI.getInstance().native_sntl_licensing_app_context_delete(this.nativeAppContext);
                this.nativeAppContext = IntPtr.Zero;
            }

            isDisposed = true;
        }

        public void Dispose()
        {
            this.Dispose(true);
            // The native context is already released, so the finalizer need not run.
            GC.SuppressFinalize(this);
        }

        /// <summary>
        /// Releases the native context if Dispose was never called.
        /// </summary>
        ~ApplicationContext()
        {
            this.Dispose(false);
        }
    }
}
