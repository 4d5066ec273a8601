using System;
using System.Threading;
using System.Windows.Forms;
using Xunit;

namespace WindowTests
{
    /// <summary>Runs a window test on its own STA thread with a time-out; handler exceptions fail the test instead of opening a dialog.</summary>
    public static class Sta
    {
        public static void Run(Action test, int timeoutMs = 30000)
        {
            Exception error = null;
            Thread t = new Thread(() =>
            {
                Application.SetUnhandledExceptionMode(UnhandledExceptionMode.ThrowException, true);
                try { test(); } catch (Exception e) { error = e; }
            });
            t.SetApartmentState(ApartmentState.STA);
            t.IsBackground = true;
            t.Start();
            Assert.True(t.Join(timeoutMs), "window test timed out");
            if (error != null) throw new Exception("window test failed", error);
        }

        /// <summary>Pumps window messages until the condition holds or two seconds pass.</summary>
        public static bool Until(Func<bool> condition)
        {
            DateTime end = DateTime.Now.AddSeconds(2);
            while (!condition() && DateTime.Now < end) { Application.DoEvents(); Thread.Sleep(10); }
            return condition();
        }
    }
}
