namespace BVe32XControl2
{
    using System;
    using System.Runtime.CompilerServices;
    using System.Runtime.InteropServices;
    using System.Security.Permissions;

    /// <summary>
    /// Event sink the ActiveX control calls into; each method forwards one event to the matching
    /// delegate field, so the control raises all events through one object.
    /// </summary>
    [TypeLibType(TypeLibTypeFlags.FHidden), ClassInterface(ClassInterfaceType.None)]
    public sealed class IBVe32XEvents_SinkHelper : IBVe32XEvents {
        /// <summary>
        /// Delegate for managing the callback
        /// </summary>
        public IBVe32XEvents_OnHchangedEventHandler m_OnHchangedDelegate;
        /// <summary>
        /// Delegate for managing the callback
        /// </summary>
        public IBVe32XEvents_OnAchangedEventHandler m_OnAchangedDelegate;
        /// <summary>
        /// Delegate for managing the callback
        /// </summary>
        public IBVe32XEvents_OnIDChangedEventHandler m_OnIDChangedDelegate;
        /// <summary>
        /// Delegate for managing the callback
        /// </summary>
        public IBVe32XEvents_OnBrowsedEventHandler m_OnBrowsedDelegate;
        /// <summary>
        /// Delegate for managing the callback
        /// </summary>
        public IBVe32XEvents_OnSelectedEventHandler m_OnSelectedDelegate;
        /// <summary>
        /// Delegate for managing the callback
        /// </summary>
        public IBVe32XEvents_OnSiteLoadedEventHandler m_OnSiteLoadedDelegate;
        /// <summary>
        /// Delegate for managing the callback
        /// </summary>
        public IBVe32XEvents_OnSiteSavedEventHandler m_OnSiteSavedDelegate;
        /// <summary>
        /// Delegate for managing the callback
        /// </summary>
        public IBVe32XEvents_OnEditedEventHandler m_OnEditedDelegate;
        /// <summary>
        /// Delegate for managing the callback
        /// </summary>
        public IBVe32XEvents_OnCalculatedEventHandler m_OnCalculatedDelegate;
        /// <summary>
        /// Delegate for managing the callback
        /// </summary>
        public IBVe32XEvents_OnOptionsSetEventHandler m_OnOptionsSetDelegate;
        /// <summary>
        /// Delegate for managing the callback
        /// </summary>
        public IBVe32XEvents_OnSiteBuiltEventHandler m_OnSiteBuiltDelegate;
        /// <summary>
        /// Delegate for managing the callback
        /// </summary>
        public IBVe32XEvents_OnWizardRunEventHandler m_OnWizardRunDelegate;
        /// <summary>
        /// Delegate for managing the callback
        /// </summary>
        public IBVe32XEvents_OnIDUnknownEventHandler m_OnIDUnknownDelegate;
        /// <summary>
        /// Delegate for managing the callback
        /// </summary>
        public IBVe32XEvents_OnAccessDeniedEventHandler m_OnAccessDeniedDelegate;
        /// <summary>
        /// Delegate for managing the callback
        /// </summary>
        public IBVe32XEvents_OnAuthorizedEventHandler m_OnAuthorizedDelegate;
        /// <summary>
        /// Delegate for managing the callback
        /// </summary>
        public IBVe32XEvents_OnClickEventHandler m_OnClickDelegate;
        /// <summary>
        /// Delegate for managing the callback
        /// </summary>
        public IBVe32XEvents_OnKeyPressEventHandler m_OnKeyPressDelegate;
        /// <summary>
        /// Connection cookie for this sink's event subscription; zero until set, and the value
        /// needed to end that subscription later.
        /// </summary>
        public int m_dwCookie;

        public void OnHchanged()
        {
            // A null delegate means no handler is attached; the event is then ignored rather than
            // raising a NullReferenceException back across the COM boundary.
            if (m_OnHchangedDelegate != null)
                m_OnHchangedDelegate();
        }

        /// <summary>
        /// Same pattern as every event here: forward only when a handler is attached.
        /// </summary>
        public void OnAchanged()
        {
            if (m_OnAchangedDelegate != null)
                m_OnAchangedDelegate();
        }

        public void OnIDChanged()
        {
            if (m_OnIDChangedDelegate != null)
                m_OnIDChangedDelegate();
        }

        public void OnBrowsed()
        {
            if (m_OnBrowsedDelegate != null)
                m_OnBrowsedDelegate();
        }

        public void OnSelected()
        {
            if (m_OnSelectedDelegate != null)
                m_OnSelectedDelegate();
        }

        public void OnSiteLoaded()
        {
            if (m_OnSiteLoadedDelegate != null)
                m_OnSiteLoadedDelegate();
        }

        public void OnSiteSaved()
        {
            if (m_OnSiteSavedDelegate != null)
                m_OnSiteSavedDelegate();
        }

        public void OnEdited()
        {
            if (m_OnEditedDelegate != null)
                m_OnEditedDelegate();
        }

        public void OnCalculated()
        {
            if (m_OnCalculatedDelegate != null)
                m_OnCalculatedDelegate();
        }

        public void OnOptionsSet()
        {
            if (m_OnOptionsSetDelegate != null)
                m_OnOptionsSetDelegate();
        }

        public void OnSiteBuilt()
        {
            if (m_OnSiteBuiltDelegate != null)
                m_OnSiteBuiltDelegate();
        }

        public void OnWizardRun()
        {
            if (m_OnWizardRunDelegate != null)
                m_OnWizardRunDelegate();
        }

        public void OnIDUnknown()
        {
            if (m_OnIDUnknownDelegate != null)
                m_OnIDUnknownDelegate();
        }

        public void OnAccessDenied()
        {
            // Access-denied is only reported; the handler returns nothing the control could act
            // on.
            if (m_OnAccessDeniedDelegate != null)
                m_OnAccessDeniedDelegate();
        }

        public void OnAuthorized()
        {
            if (m_OnAuthorizedDelegate != null)
                m_OnAuthorizedDelegate();
        }

        public void OnClick()
        {
            // Click carries no arguments; the handler learns nothing beyond the fact that a click
            // happened.
            if (m_OnClickDelegate != null)
                m_OnClickDelegate();
        }

        public void OnKeyPress(ref short KeyAscii)
        {
            // KeyAscii is passed by reference so a handler can change or clear the key code, and
            // the changed value flows back to the control; with no handler attached the value
            // returns unchanged.
            if (m_OnKeyPressDelegate != null)
                m_OnKeyPressDelegate(ref KeyAscii);
        }

        /// <summary>
        /// Internal so only code in this assembly creates sinks; every handler starts unattached
        /// and the cookie starts at zero.
        /// </summary>
        internal IBVe32XEvents_SinkHelper()
        {
            this.m_dwCookie = 0;
            this.m_OnHchangedDelegate = null;
            this.m_OnAchangedDelegate = null;
            this.m_OnIDChangedDelegate = null;
            this.m_OnBrowsedDelegate = null;
            this.m_OnSelectedDelegate = null;
            this.m_OnSiteLoadedDelegate = null;
            this.m_OnSiteSavedDelegate = null;
            this.m_OnEditedDelegate = null;
            this.m_OnCalculatedDelegate = null;
            this.m_OnOptionsSetDelegate = null;
            this.m_OnSiteBuiltDelegate = null;
            this.m_OnWizardRunDelegate = null;
            this.m_OnIDUnknownDelegate = null;
            this.m_OnAccessDeniedDelegate = null;
            this.m_OnAuthorizedDelegate = null;
            this.m_OnClickDelegate = null;
            this.m_OnKeyPressDelegate = null;
        }
    }
}
