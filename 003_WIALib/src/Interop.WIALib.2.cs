namespace WIALib {
    using System;
    using System.Runtime.InteropServices;
    
    
    // Coclass interfaces: each carries the Guid of its default interface, and "new" on it creates
    // the class named by CoClass.
    [ComImport()]
    [Guid("B10BA1BC-3713-4EC0-8EEA-690EBD2CED8A")]
    [CoClass(typeof(WiaClass))]
    public interface Wia : IWia, _IWiaEvents_Event {
    }
    
    [ComImport()]
    [Guid("B10BA1BC-3713-4EC0-8EEA-690EBD2CED8A")]
    [CoClass(typeof(SafeWiaClass))]
    public interface SafeWia : IWia {
    }
    
    [ComImport()]
    [Guid("D06D503F-4B71-40F3-94A7-66478F732BC9")]
    [CoClass(typeof(ItemClass))]
    public interface Item : IWiaDispatchItem {
    }
    
    [ComImport()]
    [Guid("5267FF5E-7CAF-4769-865D-17A25968525E")]
    [CoClass(typeof(DeviceInfoClass))]
    public interface DeviceInfo : IWiaDeviceInfo {
    }
    
    [ComImport()]
    [Guid("C34C8CE7-B253-4F89-AA25-8A24AD71D0C0")]
    [CoClass(typeof(CollectionClass))]
    public interface Collection : ICollection {
    }
    
    // Event interface WIALib._IWiaEvents, served by _IWiaEvents_EventProvider
    [ComEventInterface(typeof(_IWiaEvents), typeof(_IWiaEvents_EventProvider))]
    [TypeLibType(16)]
    [ComVisible(false)]
    public interface _IWiaEvents_Event {
        
        event _IWiaEvents_OnDeviceConnectedEventHandler OnDeviceConnected;
        
        event _IWiaEvents_OnDeviceDisconnectedEventHandler OnDeviceDisconnected;
        
        event _IWiaEvents_OnTransferCompleteEventHandler OnTransferComplete;
    }
    
    internal sealed partial class _IWiaEvents_EventProvider {
        
        /// <summary>
        /// Called by Dispose: takes every sink helper off the server and releases the connection
        /// point, so the provider holds no server connection afterwards.
        /// </summary>
        public void Finalize() {
            System.Threading.Monitor.Enter(this);
            try {
                if ((this.m_ConnectionPoint != null)) {
                    foreach (_IWiaEvents_SinkHelper sinkHelper in this.m_aEventSinkHelpers) {
                        this.m_ConnectionPoint.Unadvise(sinkHelper.m_dwCookie);
                    }
                    System.Runtime.InteropServices.Marshal.ReleaseComObject(this.m_ConnectionPoint);
                    this.m_ConnectionPoint = null;
                    this.m_aEventSinkHelpers = null;
                }
            }
            catch (System.Exception) {
            }
            finally {
                System.Threading.Monitor.Exit(this);
            }
        }
    }
}
