/*
 * Builds six sample Schlag records for tests. Four Kultur objects are created first and shared
 * between the records, so several records point to the same crop instance. Each record gets a
 * name, area, number, main and previous crop, and a fresh set of booking counts from zahlen. The
 * random counts differ on every run and between records, because they all come from one static
 * Random instance.
 */
using Datenmodel;
using static Datenmodel.GrundDaten.Kulturen;
using static Datenmodel.GrundDaten.Schlaege;
using System.Collections.Generic;
using System.Windows.Media;

namespace BraroRel.Test
{
    public class TestData
    {

        public List<Schlag> SchlagListe { get; set; } = new();
        public TestData(Daten DModell)
        {

            // Kultur objects are made with a null argument and then filled through their
            // properties. Each instance is reused below as main or previous crop, so changing one
            // crop here affects every Schlag that refers to it.
            Kultur Weizen = new(null);
            Weizen.Name = "Weizen";
            Weizen.Farbe = Colors.Olive;

            Kultur Raps = new(null);
            Raps.Name = "Raps";
            Raps.Farbe = Colors.Yellow;

            Kultur Mais = new(null);
            Mais.Name = "Mais";
            Mais.Farbe = Colors.YellowGreen;

            Kultur Erdbeere = new(null);
            Erdbeere.Name = "Erdbeere";
            Erdbeere.Farbe= Colors.Red;


            // Schlag numbers run 11 to 16, each paired with a name "Schlag n" and an area of n, or
            // n plus a fraction.
            Schlag s1 = new(null);
            s1.Name = "Schlag 1";
            s1.Flaeche = 1.2;
            s1.SchlagNr = 11;
            s1.Hauptkultur = Weizen;
            s1.Vorkultur = Raps;
            s1.BuchungsZahlen = zahlen();
            SchlagListe.Add(s1);

            Schlag s2 = new(null);
            s2.Name = "Schlag 2";
            s2.Flaeche = 2.5;
            s2.SchlagNr = 12;
            s2.Hauptkultur = Raps;
            s2.Vorkultur = Mais;
            s2.BuchungsZahlen = zahlen();
            SchlagListe.Add(s2);

            Schlag s3 = new(null);
            s3.Name = "Schlag 3";
            s3.Flaeche = 3;
            s3.SchlagNr = 13;
            s3.Hauptkultur = Mais;
            s3.Vorkultur = Weizen;
            s3.BuchungsZahlen = zahlen();
            SchlagListe.Add(s3);

            Schlag s4 = new(null);
            s4.Name = "Schlag 4";
            s4.Flaeche = 4.5;
            s4.SchlagNr = 14;
            s4.Hauptkultur = Weizen;
            s4.Vorkultur = Mais;
            s4.BuchungsZahlen = zahlen();
            SchlagListe.Add(s4);

            Schlag s5 = new(null);
            s5.Name = "Schlag 5";
            s5.Flaeche = 5;
            s5.SchlagNr = 15;
            s5.Hauptkultur = Erdbeere;
            s5.Vorkultur = Erdbeere;
            s5.BuchungsZahlen = zahlen();
            SchlagListe.Add(s5);

            Schlag s6 = new(null);
            s6.Name = "Schlag 6";
            s6.Flaeche = 6;
            s6.SchlagNr = 16;
            s6.Hauptkultur = Erdbeere;
            s6.Vorkultur = Weizen;
            s6.BuchungsZahlen = zahlen();
            SchlagListe.Add(s6);
        }

        /// <summary>
        /// Returns a new BuchungsAnzahlen whose ten Real counts are each filled by a separate wert
        /// call, so any of them may be null independently of the others.
        /// </summary>
        private Schlag.BuchungsAnzahlen zahlen()
        {
            Schlag.BuchungsAnzahlen b = new Schlag.BuchungsAnzahlen();
            b.BE.Real = wert();
            b.MM.Real = wert();
            b.PS.Real = wert();
            b.MD.Real = wert();
            b.WD.Real = wert();
            b.WA.Real = wert();
            b.ER.Real = wert();
            b.KO.Real = wert();
            b.WE.Real = wert();
            b.ADok.Real = wert();

            return b;
        }

        /// <summary>
        /// A single static instance shared by all TestData objects, so values drawn in quick
        /// succession do not repeat the same seed.
        /// </summary>
        private static readonly Random zufall = new Random();

        /// <summary>
        /// Next(15) yields 0 to 14; values above 10 become null, so about 4 in 15 results are null.
        /// For example, x = 12 gives null and x = 7 gives 7.
        /// </summary>
        private int? wert()
        {
            int x = zufall.Next(15);
            if (x > 10)
                return null;
            else return x;
        }
    }
}
