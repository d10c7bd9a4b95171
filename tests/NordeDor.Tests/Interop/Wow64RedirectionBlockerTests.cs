using System;
using NordeDor.Interop;
using Xunit;

namespace NordeDor.Tests.Interop
{
    public class Wow64RedirectionBlockerTests
    {
        [Fact]
        public void Dispose_WithNothingRedirected_LeavesWindowsAlone()
        {
            // A 64-bit process (or one off Windows) has no redirection to turn off, so neither
            // construction nor Dispose may reach kernel32; Dispose stays safe to repeat.
            Assert.True(Environment.Is64BitProcess);
            Exception ex = Record.Exception(() =>
            {
                Wow64RedirectionBlocker blocker = new Wow64RedirectionBlocker();
                blocker.Dispose();
                blocker.Dispose();
            });
            Assert.Null(ex);
        }
    }
}
