// Uses the control as a program would, with the stand-in from stubs/ in its place:
//   mono Example.exe [settings] [parity-replace]
namespace NETCommOCX.Example
{
    using System;

    internal static class Program
    {
        private static void Main(string[] args)
        {
            NETCommStub port = new NETCommStub();
            // Assigning the port to the NETComm interface sends every call below through that
            // interface, while `port` keeps RaiseOnComm and Dispose reachable.
            NETComm control = port;
            string settings = args.Length > 0 ? args[0] : "9600,n,8,1";
            string parityReplace = args.Length > 1 ? args[1] : "?";
            // The setters take their argument by ref, so they need a variable, not a literal.
            control.set_Settings(ref settings);
            control.set_ParityReplace(ref parityReplace);
            Console.WriteLine("Settings: " + control.get_Settings());
            Console.WriteLine("ParityReplace: " + control.get_ParityReplace());

            int events = 0;
            __NETComm_OnCommEventHandler handler = () => Console.WriteLine("OnComm " + ++events);
            control.OnComm += handler;
            port.RaiseOnComm();
            port.RaiseOnComm();
            control.OnComm -= handler;
            // The handler was detached just above, so this raise prints nothing and the line below
            // reports 2 events.
            port.RaiseOnComm();
            Console.WriteLine("Detached after " + events + " events");

            control.About();
            // Disposing releases the event provider that the first attach created.
            port.Dispose();
        }
    }
}
