using System;
using System.Collections.Generic;
using System.Collections.ObjectModel;
using System.Linq;
using System.Text;
using System.Threading.Tasks;
using Newtonsoft.Json.Linq;
using PortalClient.DüngeportalV3;
using PortalServer;
using Xunit;

namespace PortalClient.Tests
{
    /// <summary>Each portal call goes through the Client to the stand-in on a loopback port.</summary>
    public class ClientTests : IDisposable
    {
        private readonly PortalStandIn _portal = new PortalStandIn();
        private readonly Client _client;

        public ClientTests()
        {
            // Json.NET accepts the single quotes and unquoted names here. The values are strings,
            // and p2o5, k2o and mgo are kg per dt of yield.
            _portal.Referenzdaten["KULTUREN"] = JArray.Parse(
                "[{key:'WW', eigenschaften:{name:'Winterweizen', bedarfswert:'230', p2o5:'0.8', k2o:'0.6', mgo:'0.2'}}]");
            _client = new Client(_portal.BaseUrl);
        }

        public void Dispose() => _portal.Dispose();

        [Fact]
        public async Task ComputeN_SendsNminDateAndFertiliser_ReadsLimitsAndReport()
        {
            var request = new NBerechnungWsRequest
            {
                KulturCode = "WW", Ertragsdurchschnitt = 80, Schlagname = "Acker 1",
                Beprobungsdatum = new DateTimeOffset(2024, 3, 1, 0, 0, 0, TimeSpan.Zero),
                N0030 = 20, N3060 = 15, N6090 = 5,
                Duenger = new ObservableCollection<DuengerContainer>
                {
                    new DuengerContainer { Code = "RG", Menge = 20, Eigenanalyse = 4, Mindestwirksamkeit = 50, NTags = new Collection<string> { "JAHR_1" } }
                }
            };

            var antwort = await _client.ComputeNAsync(request);

            Assert.Equal(190, antwort.NObergrenze);
            Assert.Equal(150, antwort.NEmpfehlung);
            Assert.Null(antwort.ErrorDetails);
            // PdfData arrives as bytes whose text must begin with the PDF header.
            Assert.StartsWith("%PDF", Encoding.ASCII.GetString(antwort.PdfData));
        }

        [Fact]
        public async Task ComputeGns_ReadsRequirementPerContentClass()
        {
            var request = new GnsBerechnungWsRequest
            {
                KulturCode = "WW", Ertragsdurchschnitt = 80, PGehaltsklasse = "A", KGehaltsklasse = "D", EigenanalyseWertMg = 0.5
            };

            var antwort = await _client.ComputeGnsAsync(request);

            // 64 matches the 80 dt yield times the seeded 0.8 kg P2O5 per dt.
            Assert.Equal(64, antwort.AbfuhrP);
            Assert.Equal(96, antwort.DuengebedarfP);
            Assert.Equal(24, antwort.DuengebedarfK);
            Assert.Equal(40, antwort.DuengebedarfMg);
            Assert.NotNull(antwort.PdfData);
        }

        [Fact]
        public async Task ComputeBilanz_WithoutCropCode_ReadsBalanceLinesAndAverages()
        {
            var request = new BilanzBerechnungWsRequest
            {
                BilanzConfig = new BilanzConfig { Bilanzjahr = 2024, Stoffstrombilanz = true, StickstoffDeposition = 10 },
                BilanzMehrjaehrig = new BilanzMehrjaehrig { Nx1 = 40, Nx2 = 30, Px1 = 6, Px2 = 6, Px3 = 6, Px4 = 6, Px5 = 6 },
                NLieferung = new BilanzNLieferung { FlaecheLegumGt20 = 2 },
                Pflanzenbau = new List<BilanzPflanzenbau> { new BilanzPflanzenbau { KulturCode = "WW", NutzungCode = "K", Flaeche = 10, Ertrag = 80 } },
                MineralduengerAufnahme = new List<BilanzMineralduengerAufnahme>
                {
                    new BilanzMineralduengerAufnahme { MengeAufgenommen = 5, MengeAusgebracht = 5, DuengerContainer = new BilanzHandelsMinDuengerContainer { NGehalt = 270, P2o5Gehalt = 120 } }
                }
            };

            var antwort = await _client.ComputeBilanzAsync(request);

            var zeilen = antwort.BilanzResponseZeilen.ToDictionary(z => z.Type);
            Assert.Equal(200, zeilen["NSV_ZU_FIXIERUNG"].NfeldGes);
            // The per-hectare saldo of 165 is the total of 1650 spread over the 10 ha of the one
            // crop line.
            Assert.Equal(1650, zeilen["NSV_SALDO"].NfeldGes);
            Assert.Equal(165, zeilen["NSV_SALDO"].NfeldHa);
            Assert.Equal(60, zeilen["NSV_SALDO"].PhosphorOxidHa);
            // 78.3 fits the N saldo of 165 averaged with Nx1 40 and Nx2 30, (165 + 40 + 30) / 3,
            // rounded. 15 fits the P saldo of 60 with the five Px values of 6, (60 + 30) / 6.
            Assert.Equal(78.3, antwort.BilanzMehrjaehrigResponse.DurchschnittN);
            Assert.Equal(15, antwort.BilanzMehrjaehrigResponse.DurchschnittP);
            Assert.NotNull(antwort.PdfData);
            Assert.NotNull(antwort.PdfSsbData);
        }

        [Fact]
        public async Task GetReferenzdaten_ReadsKeysAndProperties()
        {
            var liste = await _client.GetReferenzdatenAsync(ReferenzdatenType.KULTUREN);

            var kultur = Assert.Single(liste);
            Assert.Equal("WW", kultur.Key);
            Assert.Equal("Winterweizen", kultur.Eigenschaften["name"]);
        }

        [Fact]
        public async Task RejectedRequest_ComesBackAsTypedSwaggerExceptionWithErrorDetails()
        {
            var request = new NBerechnungWsRequest { KulturCode = "XX", Ertragsdurchschnitt = 80, Beprobungsdatum = new DateTimeOffset(2024, 3, 1, 0, 0, 0, TimeSpan.Zero) };

            var ex = await Assert.ThrowsAsync<SwaggerException<NBerechnungWsResponse>>(() => _client.ComputeNAsync(request));

            Assert.Equal(400, ex.StatusCode);
            var fehler = Assert.Single(ex.Result.ErrorDetails);
            Assert.Equal("[request.kulturCode]", fehler.Source);
            Assert.Equal("Unbekannte Kultur XX.", fehler.Message);
        }

        [Fact]
        public async Task OtherErrorStatus_ComesBackAsSwaggerExceptionWithPortalMessageInItsText()
        {
            var ex = await Assert.ThrowsAsync<SwaggerException>(() => _client.GetReferenzdatenAsync((ReferenzdatenType)99));

            Assert.Equal(404, ex.StatusCode);
            Assert.Equal("{\"message\":\"Unbekannter Referenzdatentyp\",\"additionalMessage\":\"99\"}", ex.Response);
            // The body also appears in the exception's message, and the status code in its
            // ToString.
            Assert.Contains(ex.Response, ex.Message);
            Assert.Contains("404", ex.ToString());
        }
    }
}
