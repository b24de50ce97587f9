/*
 * Declares managed views of a COM layer for image devices. It holds dispatch interfaces, coclasses
 * whose extern members the runtime forwards to the COM object, and enums of property ids and flags
 * passed to those members. IWia.Devices returns a Collection that can be counted and enumerated,
 * while IWiaDeviceInfo.Create and IWia.Create yield an Item supporting UI selection, transfer,
 * picture taking and property lookup. Device connect, disconnect and transfer-complete calls from
 * the COM object's connection point land in _IWiaEvents_SinkHelper instances, each forwarding to
 * one managed delegate. _IWiaEvents_EventProvider creates, advises and unadvises those sinks under
 * a lock on itself, acquiring the connection point at first subscription and releasing it when the
 * last sink goes.
 */
namespace WIALib {
    using System;
    using System.Runtime.InteropServices;
    
    
    /// <summary>
    /// Outgoing interface the COM object calls to report events; InterfaceType 2 makes it
    /// dispatch-only, so calls arrive by DispId and the ids 1 to 3 must match the server's, not the
    /// declaration order.
    /// </summary>
    [ComImport()]
    [TypeLibType(4096)]
    [Guid("E5F04D72-6C16-42E2-BCCA-F8D0DB4ADE06")]
    [InterfaceType(2)]
    public interface _IWiaEvents {
        
        /// <summary>
        /// PreserveSig keeps each event method's declared void signature, so no
        /// HRESULT-to-exception rewriting is applied to these callbacks.
        /// </summary>
        [DispId(1)]
        [PreserveSig()]
        void OnDeviceConnected([In, MarshalAs(UnmanagedType.BStr)] string Id);
        
        [DispId(2)]
        [PreserveSig()]
        void OnDeviceDisconnected([In, MarshalAs(UnmanagedType.BStr)] string Id);
        
        /// <summary>
        /// Item arrives as a COM interface pointer and Path as a BSTR; the sink helper passes both
        /// unchanged to the managed handler.
        /// </summary>
        [DispId(3)]
        [PreserveSig()]
        void OnTransferComplete([In, MarshalAs(UnmanagedType.Interface)] Item Item, [In, MarshalAs(UnmanagedType.BStr)] string Path);
    }
    
    /// <summary>
    /// Root interface implemented by both SafeWiaClass and WiaClass; Devices hands back the device
    /// list as a Collection and Create turns a device reference into an Item.
    /// </summary>
    [ComImport()]
    [TypeLibType(4160)]
    [Guid("B10BA1BC-3713-4EC0-8EEA-690EBD2CED8A")]
    public interface IWia {
        
        [DispId(1)]
        Collection Devices {
            [DispId(1)]
            [return: MarshalAs(UnmanagedType.Interface)]
            get;
        }
        
        /// <summary>
        /// Device is marshaled as a VARIANT (UnmanagedType.Struct) and passed by reference, so the
        /// caller must supply an object variable; which kinds of value are accepted is decided by
        /// the COM object.
        /// </summary>
        [DispId(2)]
        [return: MarshalAs(UnmanagedType.Interface)]
        Item Create(
                    [In()]
                    [MarshalAs(UnmanagedType.Struct)] 
                    ref object Device);
        
        [DispId(10010)]
        [TypeLibFunc(64)]
        void _DebugDialog(
                          int fWait);
    }
    
    /// <summary>
    /// Coclass without events: it implements only IWia and SafeWia, and every member is extern, so
    /// each call goes directly to the COM object created from this class GUID;
    /// ClassInterfaceType.None adds no generated class interface.
    /// </summary>
    [TypeLibType(2)]
    [Guid("0DAD5531-BF31-43AC-A513-1F8926BBF5EC")]
    [ClassInterface(ClassInterfaceType.None)]
    [ComImport()]
    public class SafeWiaClass : IWia, SafeWia {
        
        // 
        // Members of IWia
        // 
        
        [DispId(1)]
        public extern virtual Collection Devices {
            [DispId(1)]
            [return: MarshalAs(UnmanagedType.Interface)]
            get;
        }
        
        [DispId(2)]
        [return: MarshalAs(UnmanagedType.Interface)]
        public extern virtual Item Create(
                            [In()]
                            [MarshalAs(UnmanagedType.Struct)] 
                            ref object Device);
        
        [DispId(10010)]
        [TypeLibFunc(64)]
        public extern virtual void _DebugDialog(
                                    int fWait);
    }

    /// <summary>
    /// Same IWia members as SafeWiaClass under a different class GUID, plus three events;
    /// ComSourceInterfaces ties those events to _IWiaEvents, so subscribing connects a managed
    /// handler to the object's outgoing calls.
    /// </summary>
    [TypeLibType(2)]
    [Guid("4EC4272E-2E6F-4EEB-91D0-EBC4D58E8DEE")]
    [ClassInterface(ClassInterfaceType.None)]
    [ComSourceInterfaces(typeof(_IWiaEvents))]
    [ComImport()]
    public class WiaClass : IWia, Wia, _IWiaEvents_Event {
        
        // 
        // Members of IWia
        // 
        
        [DispId(1)]
        public extern virtual Collection Devices {
            [DispId(1)]
            [return: MarshalAs(UnmanagedType.Interface)]
            get;
        }
        
        [DispId(2)]
        [return: MarshalAs(UnmanagedType.Interface)]
        public extern virtual Item Create(
                            [In()]
                            [MarshalAs(UnmanagedType.Struct)] 
                            ref object Device);
        
        [DispId(10010)]
        [TypeLibFunc(64)]
        public extern virtual void _DebugDialog(
                                    int fWait);
        
        public virtual extern event _IWiaEvents_OnDeviceConnectedEventHandler OnDeviceConnected;
        
        public virtual extern event _IWiaEvents_OnDeviceDisconnectedEventHandler OnDeviceDisconnected;
        
        public virtual extern event _IWiaEvents_OnTransferCompleteEventHandler OnTransferComplete;
    }
    
    // Event interface WIALib._IWiaEvents
    [ComVisible(false)]
    public delegate void _IWiaEvents_OnDeviceConnectedEventHandler([In, MarshalAs(UnmanagedType.BStr)] string Id);
    
    [ComVisible(false)]
    public delegate void _IWiaEvents_OnDeviceDisconnectedEventHandler([In, MarshalAs(UnmanagedType.BStr)] string Id);
    
    /// <summary>
    /// Signature mirrors _IWiaEvents.OnTransferComplete so the sink helper can forward its two
    /// arguments unchanged.
    /// </summary>
    [ComVisible(false)]
    public delegate void _IWiaEvents_OnTransferCompleteEventHandler([In, MarshalAs(UnmanagedType.Interface)] Item Item, [In, MarshalAs(UnmanagedType.BStr)] string Path);
    
    // Event sink helper class for WIALib._IWiaEvents
    [TypeLibType(TypeLibTypeFlags.FHidden)]
    [ClassInterface(ClassInterfaceType.None)]
    public sealed class _IWiaEvents_SinkHelper : _IWiaEvents {
        
        /// <summary>
        /// Cookie returned by IConnectionPoint.Advise for this sink; the provider hands it back to
        /// Unadvise on removal, so it must stay as Advise set it while the sink is registered.
        /// </summary>
        public int m_dwCookie;
        
        /// <summary>
        /// The provider's add accessors set exactly one of the three delegate fields per helper;
        /// the other two stay null, and the matching callbacks then do nothing.
        /// </summary>
        public _IWiaEvents_OnDeviceConnectedEventHandler m_OnDeviceConnectedDelegate;
        
        public _IWiaEvents_OnDeviceDisconnectedEventHandler m_OnDeviceDisconnectedDelegate;
        
        public _IWiaEvents_OnTransferCompleteEventHandler m_OnTransferCompleteDelegate;

        /// <summary>
        /// Starts unregistered and without handlers; the provider fills the cookie through Advise
        /// and then one delegate.
        /// </summary>
        internal _IWiaEvents_SinkHelper() {
            this.m_dwCookie = 0;
            this.m_OnDeviceConnectedDelegate = null;
            this.m_OnDeviceDisconnectedDelegate = null;
            this.m_OnTransferCompleteDelegate = null;
        }

        /// <summary>
        /// Called by the COM object through the connection point; the null check means a callback
        /// for an event this helper has no delegate for, or one arriving between Advise and the
        /// delegate assignment, is ignored.
        /// </summary>
        public void OnDeviceConnected(string Id) {
            if ((this.m_OnDeviceConnectedDelegate != null)) {
                this.m_OnDeviceConnectedDelegate(Id);
            }
        }

        public void OnDeviceDisconnected(string Id) {
            if ((this.m_OnDeviceDisconnectedDelegate != null)) {
                this.m_OnDeviceDisconnectedDelegate(Id);
            }
        }

        public void OnTransferComplete(Item Item, string Path) {
            if ((this.m_OnTransferCompleteDelegate != null)) {
                this.m_OnTransferCompleteDelegate(Item, Path);
            }
        }
    }
    
    // Source interface wrapper for WIALib._IWiaEvents
    internal sealed partial class _IWiaEvents_EventProvider : _IWiaEvents_Event, IDisposable {
        
        // Reference to the server's connection point container.
        private System.Runtime.InteropServices.ComTypes.IConnectionPointContainer m_ConnectionPointContainer;
        
        // Dynamic list of event sinks.
        private System.Collections.ArrayList m_aEventSinkHelpers;
        
        // Reference to the server's connection point.
        private System.Runtime.InteropServices.ComTypes.IConnectionPoint m_ConnectionPoint;

        /// <summary>
        /// Looks up the connection point for the interface id built below and starts an empty sink
        /// list. It runs only while m_ConnectionPoint is null: at first use and again after the
        /// last sink was removed. If FindConnectionPoint throws, m_ConnectionPoint stays null and
        /// the exception leaves the add accessor, so the next add retries.
        /// </summary>
        private void Init() {
            System.Runtime.InteropServices.ComTypes.IConnectionPoint pCP = null;
            System.Guid tmp = new System.Guid(new byte[16] {
                    114, 77, 240, 229, 22, 108, 226, 66, 
                    188, 202, 248, 208, 219, 74, 222, 6});
            this.m_ConnectionPointContainer.FindConnectionPoint(ref tmp, out pCP);
            this.m_ConnectionPoint = ((System.Runtime.InteropServices.ComTypes.IConnectionPoint)(pCP));
            // A new list replacing the old one loses no sinks, because m_ConnectionPoint and the
            // list are only reset to null together, and Init runs only when the connection point
            // is null.
            this.m_aEventSinkHelpers = new System.Collections.ArrayList();
        }
        
        /// <summary>
        /// All three events share one connection point, one sink list and one lock on this
        /// instance. Each add creates its own helper with its own Advise cookie, so adding the same
        /// handler twice registers two sinks and the handler runs twice per event.
        /// </summary>
        public event _IWiaEvents_OnDeviceConnectedEventHandler OnDeviceConnected {
            add {
                // Locking on this serializes adds and removes across all three events, so Init
                // runs once per connection and list updates don't interleave; any other code that
                // locks on the provider contends with them.
                System.Threading.Monitor.Enter(this);
                try {
                    if ((this.m_ConnectionPoint == null)) {
                        this.Init();
                    }
                    _IWiaEvents_SinkHelper helper = new _IWiaEvents_SinkHelper();
                    // Advise runs before the delegate is stored and before the helper is listed;
                    // if Advise throws, the helper is dropped, nothing is recorded, and the
                    // finally block still releases the lock.
                    this.m_ConnectionPoint.Advise(helper, out helper.m_dwCookie);
                    helper.m_OnDeviceConnectedDelegate = value;
                    this.m_aEventSinkHelpers.Add(helper);
                }
                finally {
                    System.Threading.Monitor.Exit(this);
                }
            }
            remove {
                System.Threading.Monitor.Enter(this);
                try {
                    if ((this.m_aEventSinkHelpers != null)) {
                        // cnt is read before the loop and counts sinks of all three events.
                        // Example: with one connect sink and one transfer-complete sink, cnt is 2,
                        // so removing the connect handler leaves the connection point open for the
                        // other.
                        int cnt = this.m_aEventSinkHelpers.Count;
                        for (int i = 0; (i < cnt); i = (i + 1)) {
                            _IWiaEvents_SinkHelper sinkHelper = ((_IWiaEvents_SinkHelper)(this.m_aEventSinkHelpers[i]));
                            // Delegate.Equals compares target and method, so only a delegate equal
                            // to one that was added matches; a never-added handler or a null value
                            // matches nothing and the call changes nothing, as does any remove
                            // while the list is null.
                            if ((((sinkHelper.m_OnDeviceConnectedDelegate != null) 
                                        && sinkHelper.m_OnDeviceConnectedDelegate.Equals(value)) 
                                        != false)) {
                                // RemoveAt shifts later entries down, which does not matter
                                // because the loop breaks right after. Only the first matching
                                // sink is removed per call, so a handler added twice needs two
                                // removes.
                                this.m_aEventSinkHelpers.RemoveAt(i);
                                // The cookie saved by Advise at add time identifies this sink to
                                // the connection point.
                                this.m_ConnectionPoint.Unadvise(sinkHelper.m_dwCookie);
                                // cnt of 1 means this was the last sink of any event, so the
                                // connection point is released and both fields reset; the next add
                                // then calls Init again.
                                if ((cnt == 1)) {
                                    System.Runtime.InteropServices.Marshal.ReleaseComObject(this.m_ConnectionPoint);
                                    this.m_ConnectionPoint = null;
                                    this.m_aEventSinkHelpers = null;
                                }
                                break;
                            }
                        }
                    }
                }
                finally {
                    System.Threading.Monitor.Exit(this);
                }
            }
        }
        
        /// <summary>
        /// Same add and remove pattern as OnDeviceConnected, differing only in which helper
        /// delegate field is set and compared.
        /// </summary>
        public event _IWiaEvents_OnDeviceDisconnectedEventHandler OnDeviceDisconnected {
            add {
                System.Threading.Monitor.Enter(this);
                try {
                    if ((this.m_ConnectionPoint == null)) {
                        this.Init();
                    }
                    _IWiaEvents_SinkHelper helper = new _IWiaEvents_SinkHelper();
                    this.m_ConnectionPoint.Advise(helper, out helper.m_dwCookie);
                    helper.m_OnDeviceDisconnectedDelegate = value;
                    this.m_aEventSinkHelpers.Add(helper);
                }
                finally {
                    System.Threading.Monitor.Exit(this);
                }
            }
            remove {
                System.Threading.Monitor.Enter(this);
                try {
                    if ((this.m_aEventSinkHelpers != null)) {
                        int cnt = this.m_aEventSinkHelpers.Count;
                        for (int i = 0; (i < cnt); i = (i + 1)) {
                            _IWiaEvents_SinkHelper sinkHelper = ((_IWiaEvents_SinkHelper)(this.m_aEventSinkHelpers[i]));
                            if ((((sinkHelper.m_OnDeviceDisconnectedDelegate != null) 
                                        && sinkHelper.m_OnDeviceDisconnectedDelegate.Equals(value)) 
                                        != false)) {
                                this.m_aEventSinkHelpers.RemoveAt(i);
                                this.m_ConnectionPoint.Unadvise(sinkHelper.m_dwCookie);
                                if ((cnt == 1)) {
                                    System.Runtime.InteropServices.Marshal.ReleaseComObject(this.m_ConnectionPoint);
                                    this.m_ConnectionPoint = null;
                                    this.m_aEventSinkHelpers = null;
                                }
                                break;
                            }
                        }
                    }
                }
                finally {
                    System.Threading.Monitor.Exit(this);
                }
            }
        }
        
        /// <summary>
        /// Same pattern again for transfer completion; its sinks share the list and count with the
        /// other two events.
        /// </summary>
        public event _IWiaEvents_OnTransferCompleteEventHandler OnTransferComplete {
            add {
                System.Threading.Monitor.Enter(this);
                try {
                    if ((this.m_ConnectionPoint == null)) {
                        this.Init();
                    }
                    _IWiaEvents_SinkHelper helper = new _IWiaEvents_SinkHelper();
                    this.m_ConnectionPoint.Advise(helper, out helper.m_dwCookie);
                    helper.m_OnTransferCompleteDelegate = value;
                    this.m_aEventSinkHelpers.Add(helper);
                }
                finally {
                    System.Threading.Monitor.Exit(this);
                }
            }
            remove {
                System.Threading.Monitor.Enter(this);
                try {
                    if ((this.m_aEventSinkHelpers != null)) {
                        int cnt = this.m_aEventSinkHelpers.Count;
                        for (int i = 0; (i < cnt); i = (i + 1)) {
                            _IWiaEvents_SinkHelper sinkHelper = ((_IWiaEvents_SinkHelper)(this.m_aEventSinkHelpers[i]));
                            if ((((sinkHelper.m_OnTransferCompleteDelegate != null) 
                                        && sinkHelper.m_OnTransferCompleteDelegate.Equals(value)) 
                                        != false)) {
                                this.m_aEventSinkHelpers.RemoveAt(i);
                                this.m_ConnectionPoint.Unadvise(sinkHelper.m_dwCookie);
                                if ((cnt == 1)) {
                                    System.Runtime.InteropServices.Marshal.ReleaseComObject(this.m_ConnectionPoint);
                                    this.m_ConnectionPoint = null;
                                    this.m_aEventSinkHelpers = null;
                                }
                                break;
                            }
                        }
                    }
                }
                finally {
                    System.Threading.Monitor.Exit(this);
                }
            }
        }

        /// <summary>
        /// Casting container to IConnectionPointContainer throws InvalidCastException here if the
        /// object lacks that interface; no connection point is requested until the first handler is
        /// added.
        /// </summary>
        public _IWiaEvents_EventProvider(object container) {
            this.m_ConnectionPointContainer = ((System.Runtime.InteropServices.ComTypes.IConnectionPointContainer)(container));
        }
        
        public void Dispose() {
            this.Finalize();
            System.GC.SuppressFinalize(this);
        }
    }
    
    /// <summary>
    /// Dispatch interface for an item, implemented by ItemClass; every member is reached by its
    /// DispId.
    /// </summary>
    [ComImport()]
    [TypeLibType(4160)]
    [Guid("D06D503F-4B71-40F3-94A7-66478F732BC9")]
    public interface IWiaDispatchItem {
        
        /// <summary>
        /// Both parameters default to 0, meaning no WiaFlag and no WiaIntent bits set; the result
        /// comes back as a Collection interface.
        /// </summary>
        [DispId(4)]
        [return: MarshalAs(UnmanagedType.Interface)]
        Collection GetItemsFromUI([In()] 
                                   WiaFlag Flags = ((WiaFlag)(0)), [In()] 
                                   WiaIntent Intent = ((WiaIntent)(0)));
        
        /// <summary>
        /// Filename goes to the server as a BSTR; AsyncTransfer defaults to false when omitted.
        /// </summary>
        [DispId(5)]
        void Transfer([In(), MarshalAs(UnmanagedType.BStr)] string Filename, [In()] 
                       bool AsyncTransfer = false);
        
        [DispId(6)]
        [return: MarshalAs(UnmanagedType.Interface)]
        Item TakePicture();
        
        /// <summary>
        /// Returns the property's VARIANT as an object, so callers cast to the runtime type they
        /// get; the id is sent as the enum's integer, e.g. PictureItemName as 4098.
        /// </summary>
        [DispId(1000)]
        [return: MarshalAs(UnmanagedType.Struct)]
        object GetPropById([In()] 
                            WiaItemPropertyId Id);
    }
    
    /// <summary>
    /// Coclass behind Item; every member is extern, so calls go to the COM object with the
    /// IWiaDispatchItem DispIds.
    /// </summary>
    [Guid("E6C45109-442C-4585-BE44-F5D2884E544A")]
    [ClassInterface(ClassInterfaceType.None)]
    [ComImport()]
    public class ItemClass : IWiaDispatchItem, Item {
        
        // 
        // Members of IWiaDispatchItem
        // 
        
        [DispId(4)]
        [return: MarshalAs(UnmanagedType.Interface)]
        public extern virtual Collection GetItemsFromUI([In()] 
                                         WiaFlag Flags = ((WiaFlag)(0)), [In()] 
                                         WiaIntent Intent = ((WiaIntent)(0)));
        
        [DispId(5)]
        public extern virtual void Transfer([In(), MarshalAs(UnmanagedType.BStr)] string Filename, [In()] 
                             bool AsyncTransfer = false);
        
        [DispId(6)]
        [return: MarshalAs(UnmanagedType.Interface)]
        public extern virtual Item TakePicture();
        
        [DispId(1000)]
        [return: MarshalAs(UnmanagedType.Struct)]
        public extern virtual object GetPropById([In()] 
                                  WiaItemPropertyId Id);
    }
    
    /// <summary>
    /// Marked Flags with one bit per value, so values combine with |: ImageTypeColor |
    /// MaximizeQuality is 1 + 131072 = 131073. The image-type bits sit at 1, 2 and 4, and the size
    /// and quality bits start at 65536.
    /// </summary>
    [Flags()]
    [Guid("E9F173A4-EF5C-4553-9F80-87ECFB636D9B")]
    public enum WiaIntent {
        
        ImageTypeColor = 1,
        
        ImageTypeGrayscale = 2,
        
        ImageTypeText = 4,
        
        MinimizeSize = 65536,
        
        MaximizeQuality = 131072,
        
        BestPreview = 262144,
    }
    
    /// <summary>
    /// Not marked Flags, though both values are distinct bits; SingleImage | UseCommonUI gives 6,
    /// which has no named member, so ToString prints 6.
    /// </summary>
    [Guid("56385E6A-12C5-419D-8516-062B9613E042")]
    public enum WiaFlag {
        
        SingleImage = 2,
        
        UseCommonUI = 4,
    }
    
    /// <summary>
    /// Ids cluster by prefix: Device from 1026, CameraDevice from 2050, ScannerDevice from 3074,
    /// FileDevice at 3330, VideoDevice from 3586, Picture from 4098, CameraPicture from 5122,
    /// ScannerPicture from 6146. Numbers skipped inside a range, such as 2058 and 2059, have no
    /// member.
    /// </summary>
    [Guid("A0115E47-C46A-4C1D-A3B5-5ADB9F2FCD04")]
    public enum WiaItemPropertyId {
        
        DeviceFirmwareVersion = 1026,
        
        DeviceConnectStatus = 1027,
        
        DeviceDeviceTime = 1028,
        
        CameraDevicePicturesTaken = 2050,
        
        CameraDevicePicturesRemaining = 2051,
        
        CameraDeviceExposureMode = 2052,
        
        CameraDeviceExposureComp = 2053,
        
        CameraDeviceExposureTime = 2054,
        
        CameraDeviceFNumber = 2055,
        
        CameraDeviceFlashMode = 2056,
        
        CameraDeviceFocusMode = 2057,
        
        CameraDevicePanPosition = 2060,
        
        CameraDeviceTiltPosition = 2061,
        
        CameraDeviceTimerMode = 2062,
        
        CameraDeviceTimerValue = 2063,
        
        CameraDevicePowerMode = 2064,
        
        CameraDeviceBatteryStatus = 2065,
        
        CameraDeviceThumbWidth = 2066,
        
        CameraDeviceThumbHeight = 2067,
        
        CameraDevicePictWidth = 2068,
        
        CameraDevicePictHeight = 2069,
        
        CameraDeviceCompressionSetting = 2071,
        
        CameraDeviceTimelapseInterval = 2073,
        
        CameraDeviceTimelapseNumber = 2074,
        
        CameraDeviceBurstInterval = 2075,
        
        CameraDeviceBurstNumber = 2076,
        
        CameraDeviceEffectMode = 2077,
        
        CameraDeviceDigitalZoom = 2078,
        
        CameraDeviceSharpness = 2079,
        
        CameraDeviceContrast = 2080,
        
        CameraDeviceCaptureMode = 2081,
        
        CameraDeviceCaptureDelay = 2082,
        
        CameraDeviceExposureIndex = 2083,
        
        CameraDeviceExposureMeteringMode = 2084,
        
        CameraDeviceFocusMeteringMode = 2085,
        
        CameraDeviceFocusDistance = 2086,
        
        CameraDeviceFocalLength = 2087,
        
        CameraDeviceRGBGain = 2088,
        
        CameraDeviceWhiteBalance = 2089,
        
        CameraDeviceUploadURL = 2090,
        
        CameraDeviceArtist = 2091,
        
        CameraDeviceCopyrightInfo = 2092,
        
        ScannerDeviceHorizontalBedSize = 3074,
        
        ScannerDeviceVerticalBedSize = 3075,
        
        ScannerDeviceHorizontalSheetFeedSize = 3076,
        
        ScannerDeviceVerticalSheetFeedSize = 3077,
        
        ScannerDeviceSheetFeederRegistration = 3078,
        
        ScannerDeviceHorizontalBedRegistration = 3079,
        
        ScannerDeviceVerticalBedRegistration = 3080,
        
        ScannerDevicePlatenColor = 3081,
        
        ScannerDevicePadColor = 3082,
        
        ScannerDeviceDocumentHandlingCapabilities = 3086,
        
        ScannerDeviceDocumentHandlingStatus = 3087,
        
        ScannerDeviceDocumentHandlingSelect = 3088,
        
        ScannerDeviceDocumentHandlingCapacity = 3089,
        
        ScannerDeviceOpticalXres = 3090,
        
        ScannerDeviceOpticalYres = 3091,
        
        ScannerDeviceEndorserCharacters = 3092,
        
        ScannerDeviceEndorserString = 3093,
        
        ScannerDeviceScanAheadPages = 3094,
        
        ScannerDeviceMaxScanTime = 3095,
        
        ScannerDevicePages = 3096,
        
        ScannerDevicePageSize = 3097,
        
        ScannerDevicePageWidth = 3098,
        
        ScannerDevicePageHeight = 3099,
        
        ScannerDevicePreview = 3100,
        
        ScannerDeviceTransparency = 3101,
        
        ScannerDeviceTransparencySelect = 3102,
        
        ScannerDeviceShowPreviewControl = 3103,
        
        ScannerDeviceMinHorizontalSheetFeedSize = 3104,
        
        ScannerDeviceMinVerticalSheetFeedSize = 3105,
        
        FileDeviceMountPoint = 3330,
        
        VideoDeviceLastPictureTaken = 3586,
        
        VideoDeviceImagesDirectory = 3587,
        
        VideoDeviceDShowDevicePath = 3588,
        
        PictureItemName = 4098,
        
        PictureFullItemName = 4099,
        
        PictureItemTime = 4100,
        
        PictureItemFlags = 4101,
        
        PictureAccessRights = 4102,
        
        PictureDatatype = 4103,
        
        PictureDepth = 4104,
        
        PicturePreferredFormat = 4105,
        
        PictureFormat = 4106,
        
        PictureCompression = 4107,
        
        PictureTymed = 4108,
        
        PictureChannelsPerPixel = 4109,
        
        PictureBitsPerChannel = 4110,
        
        PicturePlanar = 4111,
        
        PicturePixelsPerLine = 4112,
        
        PictureBytesPerLine = 4113,
        
        PictureNumberOfLines = 4114,
        
        PictureGammaCurves = 4115,
        
        PictureItemSize = 4116,
        
        PictureColorProfile = 4117,
        
        PictureMinBufferSize = 4118,
        
        /// <summary>
        /// Shares the value 4118 with PictureMinBufferSize, so the two compare equal and
        /// Enum.GetName or ToString yields a single name for both.
        /// </summary>
        PictureBufferSize = 4118,
        
        PictureRegionType = 4119,
        
        PictureIcmProfileName = 4120,
        
        PictureAppColorMapping = 4121,
        
        PicturePropStreamCompatId = 4122,
        
        PictureFilenameExtension = 4123,
        
        PictureSuppressPropertyPage = 4124,
        
        CameraPictureThumbnail = 5122,
        
        CameraPictureThumbWidth = 5123,
        
        CameraPictureThumbHeight = 5124,
        
        CameraPictureAudioAvailable = 5125,
        
        CameraPictureAudioDataFormat = 5126,
        
        CameraPictureAudioData = 5127,
        
        CameraPictureNumPictPerRow = 5128,
        
        CameraPictureSequence = 5129,
        
        CameraPictureTimedelay = 5130,
        
        ScannerPictureCurIntent = 6146,
        
        ScannerPictureXres = 6147,
        
        ScannerPictureYres = 6148,
        
        ScannerPictureXpos = 6149,
        
        ScannerPictureYpos = 6150,
        
        ScannerPictureXextent = 6151,
        
        ScannerPictureYextent = 6152,
        
        ScannerPicturePhotometricInterp = 6153,
        
        ScannerPictureBrightness = 6154,
        
        ScannerPictureContrast = 6155,
        
        ScannerPictureOrientation = 6156,
        
        ScannerPictureRotation = 6157,
        
        ScannerPictureMirror = 6158,
        
        ScannerPictureThreshold = 6159,
        
        ScannerPictureInvert = 6160,
        
        ScannerPictureWarmUpTime = 6161,
    }
    
    /// <summary>
    /// Ids for IWiaDeviceInfo.GetPropById; being a separate enum from WiaItemPropertyId, the two id
    /// sets can't be passed for each other without a cast.
    /// </summary>
    [Guid("9EED984D-AAC3-43CB-A993-98403F5ADC55")]
    public enum WiaDeviceInfoPropertyId {
        
        DeviceInfoDevId = 2,
        
        DeviceInfoVendDesc = 3,
        
        DeviceInfoDevDesc = 4,
        
        DeviceInfoDevType = 5,
        
        DeviceInfoPortName = 6,
        
        DeviceInfoDevName = 7,
        
        DeviceInfoServerName = 8,
        
        DeviceInfoRemoteDevId = 9,
        
        DeviceInfoUIClsid = 10,
        
        DeviceInfoHwConfig = 11,
        
        DeviceInfoBaudRate = 12,
        
        DeviceInfoStiGenCapabilities = 13,
        
        DeviceInfoWiaVersion = 14,
        
        DeviceInfoDriverVersion = 15,
    }
    
    /// <summary>
    /// Interface of a device entry: Type returns a BSTR string, Create returns an Item, and
    /// GetPropById takes WiaDeviceInfoPropertyId values.
    /// </summary>
    [ComImport()]
    [TypeLibType(4160)]
    [Guid("5267FF5E-7CAF-4769-865D-17A25968525E")]
    public interface IWiaDeviceInfo {
        
        [DispId(2)]
        string Type {
            [DispId(2)]
            [return: MarshalAs(UnmanagedType.BStr)]
            get;
        }
        
        [DispId(1)]
        [return: MarshalAs(UnmanagedType.Interface)]
        Item Create();
        
        [DispId(1000)]
        [return: MarshalAs(UnmanagedType.Struct)]
        object GetPropById([In()] 
                            WiaDeviceInfoPropertyId Id);
    }
    
    [Guid("34E1C006-99D2-4335-B0B1-CE7B9FE5396C")]
    [ClassInterface(ClassInterfaceType.None)]
    [ComImport()]
    public class DeviceInfoClass : IWiaDeviceInfo, DeviceInfo {
        
        // 
        // Members of IWiaDeviceInfo
        // 
        
        [DispId(2)]
        public extern virtual string Type {
            [DispId(2)]
            [return: MarshalAs(UnmanagedType.BStr)]
            get;
        }
        
        [DispId(1)]
        [return: MarshalAs(UnmanagedType.Interface)]
        public extern virtual Item Create();
        
        [DispId(1000)]
        [return: MarshalAs(UnmanagedType.Struct)]
        public extern virtual object GetPropById([In()] 
                                  WiaDeviceInfoPropertyId Id);
    }
    
    /// <summary>
    /// Extends IEnumerable so a Collection works with foreach; Count is read through DispId 1.
    /// </summary>
    [ComImport()]
    [TypeLibType(4160)]
    [Guid("C34C8CE7-B253-4F89-AA25-8A24AD71D0C0")]
    public interface ICollection : System.Collections.IEnumerable {
        
        [DispId(1)]
        int Count {
            [DispId(1)]
            get;
        }
        
        /// <summary>
        /// DispId -4 is the standard COM new-enum member; the custom marshaler wraps the returned
        /// enumerator as an IEnumerator, and new hides IEnumerable.GetEnumerator with this
        /// marshaled version.
        /// </summary>
        [DispId(-4)]
        [TypeLibFunc(64)]
        [return: MarshalAs(UnmanagedType.CustomMarshaler, MarshalType="System.Runtime.InteropServices.CustomMarshalers.EnumeratorToEnumVariantMarshaler, CustomMarshalers, Version=2.0.0.0, Culture=neutral, PublicKeyToken=b03f5f7f11d50a3a")]
        new System.Collections.IEnumerator GetEnumerator();
    }
    
    /// <summary>
    /// Coclass behind Collection; Count and GetEnumerator are extern and reach the COM object by
    /// the same DispIds as ICollection.
    /// </summary>
    [ComImport()]
    [ClassInterface(ClassInterfaceType.None)]
    [Guid("6E27C0E7-1D45-4CA7-9BF7-BD6CDDAA1ADC")]
    public class CollectionClass : ICollection, Collection {
        
        // 
        // Members of ICollection
        // 
        
        [DispId(1)]
        public extern virtual int Count {
            [DispId(1)]
            get;
        }
        
        [DispId(-4)]
        [TypeLibFunc(64)]
        [return: MarshalAs(UnmanagedType.CustomMarshaler, MarshalType="System.Runtime.InteropServices.CustomMarshalers.EnumeratorToEnumVariantMarshaler, CustomMarshalers, Version=2.0.0.0, Culture=neutral, PublicKeyToken=b03f5f7f11d50a3a")]
        public extern virtual System.Collections.IEnumerator GetEnumerator();
    }
}
