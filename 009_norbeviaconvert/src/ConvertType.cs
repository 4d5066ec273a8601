/*
 * Names the four directions a conversion can take, each with a fixed integer value.
 */
namespace norbevia.convert
{
    public enum ConvertType
    {
        ExportToJalnodex = 0,
        ImportFromJalnodex = 1,
        UpdateToJalnodex = 2,
        UpdateFromJalnodex = 3,
    }
}
