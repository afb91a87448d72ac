using System.ComponentModel;

namespace SerDeviceComm
{
    /// <summary>
    /// Base of the device blocks that are bound to the screen (L250_DLL Protocol.Isam*): raises PropertyChanged.
    /// </summary>
    public abstract class PropertyChangedNotifierClass<T> : INotifyPropertyChanged where T : PropertyChangedNotifierClass<T>
    {
        public event PropertyChangedEventHandler PropertyChanged;

        protected void OnPropertyChanged(string propertyName)
        {
            PropertyChanged?.Invoke(this, new PropertyChangedEventArgs(propertyName));
        }
    }
}
