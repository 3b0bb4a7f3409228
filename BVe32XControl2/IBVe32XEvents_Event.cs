/*
 * Declares the seventeen control events as .NET events. ComEventInterface ties them to the
 * IBVe32XEvents source interface and to the provider class, and ComVisible(false) with FHidden
 * keeps this managed-only interface out of what COM clients see.
 */
namespace BVe32XControl2
{
    using System.Runtime.InteropServices;

    /// <summary>
    /// The control's events as .NET events. IBVe32XEvents_EventProvider raises them by advising
    /// sinks on the control's IBVe32XEvents connection point.
    /// </summary>
    [ComEventInterface(typeof(IBVe32XEvents), typeof(IBVe32XEvents_EventProvider))]
    [TypeLibType(TypeLibTypeFlags.FHidden)]
    [ComVisible(false)]
    public interface IBVe32XEvents_Event
    {
        /// <summary>
        /// BVe32XClass and IBVe32XEvents_EventProvider both implement this interface, so an event
        /// added here without matching members in both fails to compile. All three lists hold the
        /// same events in the same order.
        /// </summary>
        event IBVe32XEvents_OnHchangedEventHandler OnHchanged;
        event IBVe32XEvents_OnAchangedEventHandler OnAchanged;
        event IBVe32XEvents_OnIDChangedEventHandler OnIDChanged;
        event IBVe32XEvents_OnBrowsedEventHandler OnBrowsed;
        event IBVe32XEvents_OnSelectedEventHandler OnSelected;
        event IBVe32XEvents_OnSiteLoadedEventHandler OnSiteLoaded;
        event IBVe32XEvents_OnSiteSavedEventHandler OnSiteSaved;
        event IBVe32XEvents_OnEditedEventHandler OnEdited;
        event IBVe32XEvents_OnCalculatedEventHandler OnCalculated;
        event IBVe32XEvents_OnOptionsSetEventHandler OnOptionsSet;
        event IBVe32XEvents_OnSiteBuiltEventHandler OnSiteBuilt;
        event IBVe32XEvents_OnWizardRunEventHandler OnWizardRun;
        event IBVe32XEvents_OnIDUnknownEventHandler OnIDUnknown;
        event IBVe32XEvents_OnAccessDeniedEventHandler OnAccessDenied;
        event IBVe32XEvents_OnAuthorizedEventHandler OnAuthorized;
        event IBVe32XEvents_OnClickEventHandler OnClick;
        event IBVe32XEvents_OnKeyPressEventHandler OnKeyPress;
    }
}
