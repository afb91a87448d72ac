/*
 * Connects an engine run type view to an FC250 device: the constructor loads the device's run type
 * and minimum tach into the view, and the view's save event writes them back.
 */
using PlusDeviceHandler;
using System;

namespace PlusClientHelper
{
    public class EngineRunTypePresenter
    {
        private IEngineRunTypeView _view;
        private FC250 _device;

        public EngineRunTypePresenter(IEngineRunTypeView view, Device device)
        {
            _view = view;
            _view.OnSave += Save;

            if (!(device is FC250))
            {
                throw new NotSupportedException("This class only supports FC250.");
            }

            _device = (FC250)device;

            this._view.EngineRunType = _device.EngineRunType;

            int value;
            // A MinTach that is not a whole number, e.g. "", leaves value at 0.
            int.TryParse(_device.MinTach, out value);
            
            _view.MinTach = value;
            _view.DataBind();
        }

        public void Save(object sender, EventArgs e)
        {
            _device.EngineRunType = _view.EngineRunType;

            // MinTach is written back only in Rpm mode.
            if (_device.EngineRunType == FC250.eEngineRunType.Rpm)
            {
                _device.MinTach = _view.MinTach.ToString();
            }
        }

        public void ShowView()
        {
            _view.ShowView();
        }
    }
}
