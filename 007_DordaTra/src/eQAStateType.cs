/*
 * Three state kinds; unknown comes first, so it is the default value.
 */
namespace DordaTra
{
    public enum eQAStateType
    {
        QAType_Unknown, 
        QAType_Relations, 
        QAType_Parameters
    }
}
