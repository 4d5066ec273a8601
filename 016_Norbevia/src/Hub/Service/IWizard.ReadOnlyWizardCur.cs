/*
 * Wizard contract exposing an Apply step that returns bool and a read-only integer WizardCur.
 */
namespace Norbevia.Hub.Service
{
    public interface IWizard
    {
        bool Apply();

        int WizardCur
        {
            get;
        }
    }
}
