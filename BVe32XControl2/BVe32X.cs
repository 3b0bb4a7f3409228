namespace BVe32XControl2
{
    using System.Runtime.InteropServices;

    /// <summary>
    /// The coclass interface: the control's default interface with its events, created as
    /// BVe32XClass.
    /// </summary>
    [ComImport]
    [Guid("28C648C6-2649-4162-BB5B-1DB78B32F7F3")]
    [CoClass(typeof(BVe32XClass))]
    public interface BVe32X : IBVe32X, IBVe32XEvents_Event
    {
    }
}
