/*
 * Forwards progress reports to a progress view: a ServiceProgressState in the report sets the
 * view's name and opens or closes it, and the percentage is clamped before display.
 */
namespace PlusClientHelper
{
    public class ProgressPresenter
    {
        private IProgressView _view;

        public ProgressPresenter(IProgressView view)
        {
            _view = view;
        }

        /// <summary>
        /// Its signature matches a ProgressChanged handler; reports without a ServiceProgressState
        /// still update the percentage.
        /// </summary>
        public void UpdateProgress(object sender, System.ComponentModel.ProgressChangedEventArgs e)
        {
            if (e.UserState is PlusDeviceHandler.Device.ServiceProgressState)
            {
                PlusDeviceHandler.Device.ServiceProgressState state = (PlusDeviceHandler.Device.ServiceProgressState)e.UserState;

                _view.SetName(state.name);

                if (state.isRunning)
                {
                    _view.ShowView();
                }
                else
                {
                    _view.CloseView();
                }
            }

            _view.SetProgress(ValidateProgress(e.ProgressPercentage, 100));
        }

        /// <summary>
        /// Clamps to 0..p_Max: with p_Max 100, -5 gives 0, 130 gives 100, 40 stays 40.
        /// </summary>
        private int ValidateProgress(int p_Value, int p_Max)
        {
            if (p_Value < 0)
            {
                return 0;
            }
            else if (p_Value > p_Max)
            {
                return p_Max;
            }
            else
            {
                return p_Value;
            }
        }
    }
}
