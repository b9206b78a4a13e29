/*
 * Wraps a field-related data item that may point to a file and prepares the icon shown for that
 * file. The file name comes from a communication log or from a fertiliser need record's PDF entry
 * and is resolved against the parent's fertiliser path. Icons are taken from the shell's
 * associated icon for the file and cached per extension in a static table shared by all instances.
 */
using Datenmodel;
using static Datenmodel.GrundDaten.KommunikationsLogs;
using System.IO;
using System.Windows.Media.Imaging;

namespace BraroRel.Ansichten.Schlag
{
    internal class SchlagDokument
    {
        /// <summary>
        /// Shared by all documents and filled on demand, so the icon read for the first file of an
        /// extension is reused for every later file with that extension.
        /// </summary>
        internal static Datenmodel.Dictionary<string,System.Drawing.Icon> Icons = new Datenmodel.Dictionary<string, System.Drawing.Icon> ();

        public SchlagDokument(VmSchlagMain parent, DatenElemetMaster data)
        {
            Parent = parent;
            Data = data;
            if(data is KommunikationsLog k) {  Datei = k.Datei; }
            else if(data is Datenmodel.GrundDaten.DungBedarfswerte.DuengeBedarf d) { if(d.PdfN != null) Datei = d.PdfN; }
            // Without a file name no icon is built and DSymbol stays null.
            if (string.IsNullOrEmpty(Datei))return;
            if (File.Exists(Path.Combine(parent.parent.DungePfad(), Datei)))
            {
                MemoryStream memory = new MemoryStream();
                DSymbol = new BitmapImage();
                // The GDI icon is converted into a WPF image by saving it as PNG into memory and
                // loading that stream.
                GetIcon(Path.Combine(parent.parent.DungePfad(), Datei)).ToBitmap().Save(memory, System.Drawing.Imaging.ImageFormat.Png);
                // The stream must be rewound after writing, otherwise the image would read from
                // its end and find no data.
                memory.Position = 0;
                DSymbol.BeginInit();
                DSymbol.StreamSource = memory;
                DSymbol.EndInit();
            }
        }

        private System.Drawing.Icon GetIcon(string filePath)
        {
            var extension = Path.GetExtension(filePath).ToLowerInvariant();
            if (!Icons.ContainsKey(extension))
            {
                Icons[extension] = System.Drawing.Icon.ExtractAssociatedIcon(filePath);
            }
            return Icons[extension];            
        }

        public DatenElemetMaster Data { get; set; }
        public VmSchlagMain Parent { get; set; }

        public string Datei { get; set; }
        /// <summary>
        /// Returns the part before the first dot, so "bericht.v2.pdf" gives "bericht", while a name
        /// without a dot is returned whole.
        /// </summary>
        public string Name { get
            {
                if(string.IsNullOrEmpty(Datei)) return string.Empty;
                string[] s=Datei.Split('.');
                return s.Length > 1 ? s[0] : Datei;
            } }

        public BitmapImage DSymbol { get; set; }
    }
}
