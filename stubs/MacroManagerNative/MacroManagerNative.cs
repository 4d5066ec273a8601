// Stand-in for the native layer of the host's macro manager: the macro module record, its status,
// the project record and the two calls that 020's DesignTime makes into the host. The module
// keeps its status; the macro dialog counts how often it was asked to refresh.
public struct MacroModule
{
    public ModuleStatus.Enum Status;
}

public static class ModuleStatus
{
    public enum Enum { Unchanged, Modified }
}

public class ProjectInfo
{
}

public static unsafe class Methods
{
    public static int MacroDialogUpdates;

    public static void SetModuleStatus(MacroModule* module, ModuleStatus.Enum status)
    {
        if (module != null)
            module->Status = status;
    }

    public static void UpdateRevitMacroDialog()
    {
        MacroDialogUpdates++;
    }
}
