/*
 * View contract for showing, naming, updating and closing a progress display.
 */
namespace PlusClientHelper
{
    public interface IProgressView
    {
        void SetProgress(int value);
        void SetName(string name);
        void ShowView();
        void CloseView();
    }
}
