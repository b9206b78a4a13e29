using System;
using System.Globalization;
using System.Threading;
using BraroRel.Ansichten.Biogas;
using BraroRel.Modelle;
using Xunit;

namespace BraroRel.Tests
{
    /// <summary>The period of the biogas account statement (VmAusgabeBGA).</summary>
    public class AusgabeBGATests
    {
        [Fact]
        public void JahrEndetAmSilvesterUndLaesstNeujahrDemFolgejahr()
        {
            Thread.CurrentThread.CurrentCulture = new CultureInfo("de-DE");

            VmAusgabeBGA.Zeitraum.Bestimmen(new VmBiogasMain.Item { Id = 2024 }, null, null, out DateTime von, out DateTime bis);

            // Kontenblatt takes bis as a whole day: 1 January 2025 belongs to 2025 only.
            Assert.Equal(new DateTime(2024, 1, 1), von);
            Assert.Equal(new DateTime(2024, 12, 31), bis);
        }
    }
}
