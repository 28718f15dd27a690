/*
 * The tests check the interface's constants, the round-trip of its two string properties, and the
 * OnComm attach and detach rules. The first tests drive everything through NETCommStub. The later
 * tests build the event provider that __NETComm_Event's ComEventInterface attribute names, over a
 * Container. That Container counts lookups and unadvises and can be set to fail either step or to
 * fire an event while a sink is being advised.
 */
namespace NETCommOCX.Tests
{
    using System;
    using System.Reflection;
    using System.Runtime.InteropServices;
    using Xunit;

    public class NETCommTests
    {
        [Fact]
        public void ConstantsKeepTheNumbersTheControlExchanges()
        {
            // Every member value is pinned, so renumbering or adding a member fails these
            // exact-array comparisons.
            Assert.Equal(new[] { 0, 1, 2, 3 }, (int[])Enum.GetValues(typeof(HandshakeConstants)));
            Assert.Equal(new[] { 0, 1 }, (int[])Enum.GetValues(typeof(InputModeConstants)));
            // 1005 is absent from the list, so a member with that value would fail the test.
            Assert.Equal(new[] { 1, 2, 3, 4, 5, 6, 7, 1001, 1002, 1003, 1004, 1006, 1007, 1008, 1009, 1010 },
                (int[])Enum.GetValues(typeof(NETCommConstants)));
        }

        [Fact]
        public void SettingsAndParityReplaceComeBackAsSet()
        {
            NETComm control = new NETCommStub();
            string settings = "9600,n,8,1", parityReplace = "?";
            control.set_Settings(ref settings);
            control.set_ParityReplace(ref parityReplace);
            Assert.Equal("9600,n,8,1", control.get_Settings());
            Assert.Equal("?", control.get_ParityReplace());
            control.About();
        }

        [Fact]
        public void EveryAttachedHandlerRunsOncePerAttachAndEvent()
        {
            NETCommStub port = new NETCommStub();
            NETComm control = port;
            int a = 0, b = 0;
            __NETComm_OnCommEventHandler handlerA = () => a++;
            control.OnComm += handlerA;
            // Attaching the same delegate twice gives two attachments, so one raise increments `a`
            // to 2.
            control.OnComm += handlerA;
            control.OnComm += () => b++;
            port.RaiseOnComm();
            Assert.Equal(2, a);
            Assert.Equal(1, b);
        }

        [Fact]
        public void DetachRemovesOneAttachAtATime()
        {
            NETCommStub port = new NETCommStub();
            NETComm control = port;
            int a = 0, b = 0;
            __NETComm_OnCommEventHandler handlerA = () => a++, handlerB = () => b++;
            // Detaching a handler that was never attached must have no effect and must not throw.
            control.OnComm -= handlerA;
            control.OnComm += handlerA;
            control.OnComm += handlerA;
            control.OnComm -= handlerB;
            // Only one of the two attachments of handlerA is removed, so the raise below counts 1.
            control.OnComm -= handlerA;
            port.RaiseOnComm();
            Assert.Equal(1, a);
            control.OnComm -= handlerA;
            // Removing past the last attachment is a no-op, so `a` stays 1 after the second raise.
            control.OnComm -= handlerA;
            port.RaiseOnComm();
            Assert.Equal(1, a);
            Assert.Equal(0, b);
        }

        [Fact]
        public void ReleasingTheControlDisposesItsEventProvider()
        {
            // Attaching creates the event provider, and the test only needs Dispose to release it
            // without throwing.
            NETCommStub port = new NETCommStub();
            ((NETComm)port).OnComm += () => { };
            port.Dispose();
        }

        /// <summary>
        /// Container serves as both the container and its single connection point, because
        /// FindConnectionPoint hands back itself.
        /// </summary>
        private class Container : UCOMIConnectionPointContainer, UCOMIConnectionPoint
        {
            public bool FailFind, FailAdvise, RaiseDuringAdvise;
            public int Finds, Unadvises;

            public void FindConnectionPoint(ref Guid riid, out UCOMIConnectionPoint ppCP)
            {
                Finds++;
                if (FailFind) throw new COMException("find");
                ppCP = this;
            }

            public void Advise(object pUnkSink, out int pdwCookie)
            {
                if (FailAdvise) throw new COMException("advise");
                // Fires the event on the sink before Advise returns a cookie.
                if (RaiseDuringAdvise) ((__NETComm)pUnkSink).OnComm();
                pdwCookie = 1;
            }

            public void Unadvise(int dwCookie) { Unadvises++; }
            public void EnumConnectionPoints(out UCOMIEnumConnectionPoints ppEnum) { throw new NotImplementedException(); }
            public void GetConnectionInterface(out Guid pIID) { throw new NotImplementedException(); }
            public void GetConnectionPointContainer(out UCOMIConnectionPointContainer ppCPC) { throw new NotImplementedException(); }
            public void EnumConnections(out UCOMIEnumConnections ppEnum) { throw new NotImplementedException(); }
        }

        /// <summary>
        /// Creates the event provider the way NETCommStub.EventProvider does: it takes the
        /// provider's type from the attribute and passes `parent` to its constructor.
        /// </summary>
        private static __NETComm_Event ProviderFor(object parent)
        {
            Type provider = typeof(__NETComm_Event).GetCustomAttribute<ComEventInterfaceAttribute>().EventProvider;
            return (__NETComm_Event)Activator.CreateInstance(provider, parent);
        }

        [Fact]
        public void FailedAttachListsNothingAndTheNextAttachLooksUpAgain()
        {
            Container container = new Container { FailFind = true };
            __NETComm_Event events = ProviderFor(container);
            __NETComm_OnCommEventHandler handler = () => { };
            Assert.Throws<COMException>(() => events.OnComm += handler);
            container.FailFind = false;
            container.FailAdvise = true;
            Assert.Throws<COMException>(() => events.OnComm += handler);
            // Two finds show that a failed attach keeps no connection point, so the next attach
            // looks one up again.
            Assert.Equal(2, container.Finds);
            events.OnComm -= handler;
            // Neither attach succeeded, so detaching has no sink to release and calls no Unadvise.
            Assert.Equal(0, container.Unadvises);
        }

        [Fact]
        public void TheAttachAfterTheLastDetachRunsInitAgain()
        {
            Container container = new Container();
            __NETComm_Event events = ProviderFor(container);
            __NETComm_OnCommEventHandler handler = () => { };
            events.OnComm += handler;
            events.OnComm -= handler;
            events.OnComm += handler;
            // After the last detach the provider drops its connection point, so the next attach
            // runs a second find.
            Assert.Equal(2, container.Finds);
        }

        [Fact]
        public void ParentThatIsNoContainerIsRefused()
        {
            // The provider's constructor throws InvalidCastException for a parent that is not a
            // connection-point container, and Activator.CreateInstance wraps that exception in
            // TargetInvocationException.
            Exception e = Assert.Throws<TargetInvocationException>(() => ProviderFor(new object()));
            Assert.IsType<InvalidCastException>(e.InnerException);
        }

        [Fact]
        public void OnCommDuringAdviseIsDropped()
        {
            int calls = 0;
            ProviderFor(new Container { RaiseDuringAdvise = true }).OnComm += () => calls++;
            // The sink's OnComm runs inside Advise, before the handler is listed, so the handler
            // is never called.
            Assert.Equal(0, calls);
        }
    }
}
