/*
 * Wizard page contract: Apply reports success, WizardCur exposes an integer.
 */
namespace Norbevia.Hub.Service
{
    public interface IWizard
    {
        bool Apply();
        int WizardCur { get; }
    }
}
