/*
 * Gives data objects one call that tells change listeners the whole object changed.
 */
using System.ComponentModel;

namespace Backend.API.v1.dto
{
    public class DTOBase : INotifyPropertyChanged
    {
        public event PropertyChangedEventHandler PropertyChanged;

        public void HasChanged()
        {
            // A null property name means every property changed; with no subscribers nothing is
            // raised.
            if (this.PropertyChanged != null) this.PropertyChanged(this, new PropertyChangedEventArgs(null));
        }
    }
}
