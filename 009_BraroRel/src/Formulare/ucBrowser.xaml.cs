/*
 * Code-behind for a browser view. The class adds no handlers, fields or properties, and its
 * constructor only loads the markup-defined content through InitializeComponent.
 */
using GMap.NET;
using ASSWControls;
using Datenmodel;
using Microsoft.Win32;
using Microsoft.Web.WebView2.Wpf;
using BraroRel.Formulare.Mandanten;
using BraroRel.Menu;
using BraroRel.Modelle;
using System;
using System.CodeDom.Compiler;
using System.Text;
using System.Windows;
using System.Windows.Controls;

using System.Windows.Media;
using Drawing = System.Drawing;
using Encoder = System.Drawing.Imaging.Encoder;
using DateTime = System.DateTime;
using Clipboard = System.Windows.Clipboard;

namespace BraroRel.Formulare
{
    /// <summary>
    /// Interaction logic for ucBrowser.xaml
    /// </summary>
    public partial class ucBrowser : UserControl
    {
        public ucBrowser()
        {
            this.InitializeComponent();
        }
    }
}
