namespace NETCommOCX {
    using System;
    using System.Reflection;
    using System.Runtime.CompilerServices;
    using System.Runtime.InteropServices;
    using System.Collections;


    /// <summary>
    ///The delegate to use for handling OnCommEvent events.
    ///</summary>
    [ComVisible(false)]
    public delegate void __NETComm_OnCommEventHandler();

    /// <summary>
    ///This class is used to encapsulate the __NETComm COM event source.
    ///</summary>
    [
    ClassInterface(ClassInterfaceType.None)
    ]
    internal sealed class __NETComm_SinkHelper : __NETComm
    {
        /// <summary>
        ///The delegate for the OnComm event.
        ///</summary>
        public __NETComm_OnCommEventHandler m_OnCommDelegate;

        /// <summary>
        ///The connection point cookie
        ///</summary>
        public int m_dwCookie;

        internal __NETComm_SinkHelper()
        {
            m_dwCookie = 0;
            m_OnCommDelegate = null;
        }

        /// <summary>
        ///Boiler-plate method used to invoke the OnComm event.
        ///</summary>
        public void OnComm()
        {
            // Events fired before a delegate is attached are ignored rather than invoked on null.
            if (m_OnCommDelegate != null)
            {
                m_OnCommDelegate.Invoke();
            }
        }
    }


    /// <summary>
    ///This class is used to provide the IDE notifications used to determine when the client wishes
    ///to add an event handler to the event source object.
    ///</summary>
    internal sealed partial class __NETComm_EventProvider : __NETComm_Event, IDisposable
    {
        private System.Runtime.InteropServices.UCOMIConnectionPointContainer m_ConnectionPointContainer;
        private ArrayList m_aEventSinkHelpers;
        private System.Runtime.InteropServices.UCOMIConnectionPoint m_ConnectionPoint;

        private void Init()
        {
            System.Runtime.InteropServices.UCOMIConnectionPoint tempConnectionPoint = null;
            Guid tempGuid = typeof(__NETComm).GUID;

            // The interface ID is __NETComm's. If FindConnectionPoint fails it
            // throws, so m_ConnectionPoint stays null and the next add calls Init again.
            m_ConnectionPointContainer.FindConnectionPoint(ref tempGuid, out tempConnectionPoint);
            m_ConnectionPoint = tempConnectionPoint;
            // The list is created fresh on every Init, which happens again after the last handler
            // is removed.
            m_aEventSinkHelpers = new ArrayList();

        }

        /// <summary>
        /// Event to expose to clients that wish to be notified of events originating
        /// from the COM object.
        /// </summary>
        public event __NETComm_OnCommEventHandler OnComm
        {
            add
            {
                // Locking serializes add and remove, so Init, Advise and the list updates never
                // interleave across threads.
                System.Threading.Monitor.Enter(this);
                try
                {
                    // The connection point is looked up lazily on the first add, or again after
                    // the last remove cleared it.
                    if (m_ConnectionPoint == null)
                    {
                        Init();
                    }
                    __NETComm_SinkHelper tempSinkHelper = new __NETComm_SinkHelper();

                    // If Advise throws, the helper never reaches the list, so remove never tries
                    // to Unadvise a cookie that was not issued.
                    m_ConnectionPoint.Advise(tempSinkHelper, out tempSinkHelper.m_dwCookie);
                    // The delegate is stored only after Advise. A callback arriving in between
                    // finds it null and is dropped.
                    tempSinkHelper.m_OnCommDelegate = value;
                    m_aEventSinkHelpers.Add(tempSinkHelper);
                }
                finally
                {
                    System.Threading.Monitor.Exit(this);
                }
            }
            remove
            {
                System.Threading.Monitor.Enter(this);
                try
                {
                    // Count is taken before any removal. A value of 1 therefore means the entry
                    // removed below was the only one. With no list (nothing attached) it is 0.
                    int count = m_aEventSinkHelpers == null ? 0 : m_aEventSinkHelpers.Count;
                    int i = 0;
                    if (0 < count)
                    {
                        do
                        {
                            __NETComm_SinkHelper tempSinkHelper = (__NETComm_SinkHelper)m_aEventSinkHelpers[i];
                            if (tempSinkHelper.m_OnCommDelegate != null)
                            {
                                // Only the first helper whose delegate equals the one being
                                // removed is detached. A handler added twice needs two removes,
                                // and a handler that was never added is ignored.
                                if (tempSinkHelper.m_OnCommDelegate.Equals(value))
                                {
                                    m_aEventSinkHelpers.RemoveAt(i);
                                    m_ConnectionPoint.Unadvise(tempSinkHelper.m_dwCookie);

                                    // After the last sink is unadvised, both fields are cleared so
                                    // the next add starts over with Init.
                                    if (count <= 1)
                                    {
                                        m_ConnectionPoint = null;
                                        m_aEventSinkHelpers = null;
                                    }
                                    break;
                                }
                            }
                            i++;
                        }
                        while (i < count);
                    }
                }
                finally
                {
                    System.Threading.Monitor.Exit(this);
                }
            }
        }

        /// <summary>
        /// Initializes a new instance of the __NETComm_EventProvider class that is used
        /// by the wrapped class containing this internal class to provide notifications
        /// to clients registering handlers for the events wrapped in this class.
        /// </summary>
        /// <param name="objParent">
        /// The parent object.
        /// </param>
        public __NETComm_EventProvider(Object objParent)
        {
            // The parent must implement UCOMIConnectionPointContainer, or this cast throws.
            m_ConnectionPointContainer = (System.Runtime.InteropServices.UCOMIConnectionPointContainer)objParent;
        }

        /// <summary>
        /// Releases resources associated with this object
        ///</summary> 
        public void Dispose()
        {
            typeof(object).GetMethod("Finalize", BindingFlags.Instance | BindingFlags.NonPublic).Invoke(this, null);
            GC.SuppressFinalize(this);
        }
    }

    // Handshake constants
    [Guid("83986CA3-EF64-429D-85A4-FD163F5B1482")]
    public enum HandshakeConstants
    {
        /// <summary>
        /// Values run 0 to 3 in declaration order and are exchanged with the control as numbers, so
        /// the order must not change.
        /// </summary>
        comNone,
        comXOnXoff,
        comRTS,
        comXonXoffRTS

    }

    //Input Mode
    [Guid("79D38D4C-6C00-4D5D-AB60-FC9E785E09D5")]
    public enum InputModeConstants
    {
        /// <summary>
        /// Text is 0 and Binary is 1.
        /// </summary>
        comInputModeText,
        comInputModeBinary
    }

    [Guid("877C7523-1F2F-403A-A39A-0604BBA1AB63")]
    public enum NETCommConstants
    {
        /// <summary>
        /// Communication events use 1 to 7. Error codes start at 1001, so a code alone tells
        /// whether it is an event or an error.
        /// </summary>
        NETComm_EV_SEND = 1,
        NETComm_EV_RECEIVE = 2,
        NETComm_EV_CTS = 3,
        NETComm_EV_DSR = 4,
        NETComm_EV_CD = 5,
        NETComm_EV_RING = 6,
        NETComm_EV_EOF = 7,
        NETComm_ER_BREAK = 1001,
        NETComm_ER_CTSTO = 1002,
        NETComm_ER_DSRTO = 1003,
        NETComm_ER_FRAME = 1004,
        NETComm_ER_OVERRUN = 1006,
        NETComm_ER_CDTO = 1007,
        NETComm_ER_RXOVER = 1008,
        NETComm_ER_RXPARITY = 1009,
        NETComm_ER_TXFULL = 1010,

    }

    //
    // Summary:
    //     Dispinterface of the COM component, through which it raises its events.
    [
    ComImport,
    Guid("E6501BD4-DD07-47BA-9894-E4840AED68F2"),
    InterfaceType(ComInterfaceType.InterfaceIsIDispatch),
    TypeLibType(TypeLibTypeFlags.FHidden
                    | TypeLibTypeFlags.FNonExtensible
                    | TypeLibTypeFlags.FDispatchable)
    ]
    public interface __NETComm
    {

        [
        MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall),
        DispId(0x1)]
        void OnComm();
    }

    //
    // Summary:
    //     Dual interface of the COM component. 
    [
    ComImport,
    ComConversionLoss(),
    Guid("75DC9C13-9279-4302-B4CF-9AECABB17300"),
    TypeLibType(TypeLibTypeFlags.FHidden
                    | TypeLibTypeFlags.FDual
                    | TypeLibTypeFlags.FNonExtensible
                    | TypeLibTypeFlags.FDispatchable)
    ]
    public interface _NETComm
    {

        /// <summary>
        /// COM binds these methods by vtable position, so this entry and the order of the members
        /// after it must stay as they are.
        /// </summary>
        void _VtblGap7_482();

        /// <summary>
        /// The get and set accessors of one property share a DispId.
        /// </summary>
        [MethodImpl(MethodImplOptions.InternalCall),
        DispId(0x6803000B)]
        [return: MarshalAs(UnmanagedType.BStr)]
        string get_ParityReplace();

        /// <summary>
        /// The string is passed by reference in both directions, so the control may write back into
        /// the caller's variable.
        /// </summary>
        [MethodImpl(MethodImplOptions.InternalCall),
        DispId(0x6803000B)]
        void set_ParityReplace([In, Out, MarshalAs(UnmanagedType.BStr)] ref string p0);

        [MethodImpl(MethodImplOptions.InternalCall),
        DispId(0x68030008)]
        void set_Settings([In, Out, MarshalAs(UnmanagedType.BStr)] ref string p0);

        [MethodImpl(MethodImplOptions.InternalCall),
        DispId(0x68030008)]
        [return: MarshalAs(UnmanagedType.BStr)]
        string get_Settings();

        /// <summary>
        /// -552 is the standard DispId reserved for an ActiveX control's About box.
        /// </summary>
        [
        MethodImpl(MethodImplOptions.InternalCall),
        DispId(-552),
                TypeLibFunc(TypeLibFuncFlags.FHidden)]
        void About();
    }

    //
    // Summary:
    //     Event interface of the COM component. The runtime creates the event provider it names.
    [
    ComEventInterface(typeof(__NETComm), typeof(__NETComm_EventProvider)),
    ComVisible(false)
    ]
    public interface __NETComm_Event
    {
        event __NETComm_OnCommEventHandler OnComm;
    }

    //
    // Summary:
    //     Coclass interface of the COM component, the type that programs use.
    [
    ComImport,
    Guid("75DC9C13-9279-4302-B4CF-9AECABB17300"),
    CoClass(typeof(NETCommClass))
    ]
    public interface NETComm : _NETComm, __NETComm_Event
    {
    }

    //
    // Summary:
    //     Coclass of the COM component. 
    [
    ComImport,
    ClassInterface(ClassInterfaceType.None),
    ComSourceInterfaces("NETCommOCX.__NETComm\0\0"),
    Guid("53867031-6B4D-4F7D-B089-5DFEC731F5FA"),
    TypeLibType(TypeLibTypeFlags.FControl)
    ]
    public class NETCommClass : _NETComm, NETComm, __NETComm_Event
    {

        [MethodImpl(MethodImplOptions.InternalCall)]
        public virtual extern void _VtblGap7_482();

        [MethodImpl(MethodImplOptions.InternalCall),
        DispId(0x6803000B)]
        [return: MarshalAs(UnmanagedType.BStr)]
        public virtual extern string get_ParityReplace();

        [MethodImpl(MethodImplOptions.InternalCall),
        DispId(0x6803000B)]
        public virtual extern void set_ParityReplace([In, Out, MarshalAs(UnmanagedType.BStr)] ref string p0);

        [MethodImpl(MethodImplOptions.InternalCall),
        DispId(0x68030008)]
        public virtual extern void set_Settings([In, Out, MarshalAs(UnmanagedType.BStr)] ref string p0);

        [MethodImpl(MethodImplOptions.InternalCall),
        DispId(0x68030008)]
        [return: MarshalAs(UnmanagedType.BStr)]
        public virtual extern string get_Settings();

        [
        DispId(-552),
                MethodImpl(MethodImplOptions.InternalCall),
                TypeLibFunc(TypeLibFuncFlags.FHidden)]
        virtual public extern void About();

        public virtual extern event __NETComm_OnCommEventHandler OnComm;

    }

}
