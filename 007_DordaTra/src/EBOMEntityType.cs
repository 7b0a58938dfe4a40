/*
 * Entity kinds 0 to 5, declared out of order; zero, NOT_DEFINED, is the default.
 */
namespace DordaTra
{
    public enum EBOMEntityType
    {
        ASSEMBLY_AS_PART = 4,
        EXPANDABLE_ASSEMBLY = 3,
        NON_GEOMETRIC_AS_PART = 2,
        NOT_BOMABLE = 1,
        NOT_DEFINED = 0,
        REAL_PART = 5
    }
}
