using System;
using System.IO;
using JaldaRel.DriveDatabase;
using Xunit;

namespace JaldaRel.DriveDatabase.Tests
{
    public class DriveDatabaseTests
    {
        [Fact]
        public void Smoke()
        {
            Assert.True(true);
        }
    }
}
