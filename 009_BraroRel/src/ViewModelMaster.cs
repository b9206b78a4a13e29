/*
 * Exposes a Daten model through DModell, fetched on first read and then cached, and raises
 * PropertyChanged for either an explicit name or the calling member's name.
 */
using Datenmodel;
using System.ComponentModel;
using System.Runtime.CompilerServices;

namespace BraroRel
{
    public class ViewModelMaster : INotifyPropertyChanged
    {
        #region Fields

        private Daten _dmodell;

        #endregion Fields

        #region Events

        public event PropertyChangedEventHandler? PropertyChanged;

        public void OnPropertyChanged(string value)
        {
            PropertyChanged?.Invoke(this, new PropertyChangedEventArgs(value));
        }

        /// <summary>
        /// With no argument, the caller's member name is filled in, so a property setter can raise
        /// its own notification without passing a string.
        /// </summary>
        internal void NotifyPropertyChanged([CallerMemberName] string propertyName = "")
        {
            PropertyChanged?.Invoke(this, new PropertyChangedEventArgs(propertyName));
        }

        #endregion Events

        #region Properties

        public Daten DModell
        {
            get
            {
                if (_dmodell == null)
                    _dmodell = Daten.get_Instance();
                return _dmodell;
            }
        }

        #endregion Properties
    }
}
