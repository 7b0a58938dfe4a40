/*
 * Names the forms output can take: trace, returned string, dialog or file.
 */
namespace DordaTra
{
    public enum eOutputType
    {
        OutputType_Trace,
        OutputType_ReturnString,
        OutputType_Dialog,
        OutputType_ToFile,
        OutputType_AppendToFile
    }
}
