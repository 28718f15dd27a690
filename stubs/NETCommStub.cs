// Stand-in for the serial-port ActiveX control that NETCommOCX wraps: the control is a Windows COM
// component that can't be had here. No port is opened; RaiseOnComm stands for the port reporting
// an event. It does the runtime's part too: it creates the event provider that __NETComm_Event's
// ComEventInterface attribute names, and disposes it when the control is released.
namespace NETCommOCX
{
    using System;
    using System.Collections.Generic;
    using System.Runtime.InteropServices;

    public class NETCommStub : NETComm, UCOMIConnectionPointContainer, UCOMIConnectionPoint, IDisposable
    {
        private string m_Settings = "";
        private string m_ParityReplace = "";
        private readonly Dictionary<int, __NETComm> m_Sinks = new Dictionary<int, __NETComm>();
        private int m_LastCookie;
        private __NETComm_Event m_EventProvider;

        public virtual void _VtblGap7_482() { }

        public string get_ParityReplace() { return m_ParityReplace; }

        public void set_ParityReplace(ref string p0) { m_ParityReplace = p0; }

        public string get_Settings() { return m_Settings; }

        public void set_Settings(ref string p0) { m_Settings = p0; }

        public void About()
        {
            Console.WriteLine("NETComm stand-in: serial-port control without a port (stubs/)");
        }

        public event __NETComm_OnCommEventHandler OnComm
        {
            add { EventProvider().OnComm += value; }
            remove { EventProvider().OnComm -= value; }
        }

        private __NETComm_Event EventProvider()
        {
            if (m_EventProvider == null)
            {
                ComEventInterfaceAttribute attribute = (ComEventInterfaceAttribute)Attribute.GetCustomAttribute(
                    typeof(__NETComm_Event), typeof(ComEventInterfaceAttribute));
                m_EventProvider = (__NETComm_Event)Activator.CreateInstance(attribute.EventProvider, this);
            }
            return m_EventProvider;
        }

        /// <summary>
        /// Stands for the port reporting an event: calls OnComm on every advised sink.
        /// </summary>
        public void RaiseOnComm()
        {
            foreach (__NETComm sink in new List<__NETComm>(m_Sinks.Values))
            {
                sink.OnComm();
            }
        }

        public void Dispose()
        {
            if (m_EventProvider != null)
            {
                ((IDisposable)m_EventProvider).Dispose();
            }
        }

        public void FindConnectionPoint(ref Guid riid, out UCOMIConnectionPoint ppCP)
        {
            if (riid != typeof(__NETComm).GUID)
            {
                throw new COMException("No connection point for " + riid);
            }
            ppCP = this;
        }

        public void Advise(object pUnkSink, out int pdwCookie)
        {
            pdwCookie = ++m_LastCookie;
            m_Sinks.Add(pdwCookie, (__NETComm)pUnkSink);
        }

        public void Unadvise(int dwCookie)
        {
            m_Sinks.Remove(dwCookie);
        }

        public void GetConnectionInterface(out Guid pIID) { pIID = typeof(__NETComm).GUID; }

        public void GetConnectionPointContainer(out UCOMIConnectionPointContainer ppCPC) { ppCPC = this; }

        public void EnumConnectionPoints(out UCOMIEnumConnectionPoints ppEnum) { throw new NotImplementedException(); }

        public void EnumConnections(out UCOMIEnumConnections ppEnum) { throw new NotImplementedException(); }
    }
}
