/*
 * Table types 1 to 4, plus UNDEFINED at zero, which an uninitialized field holds by default.
 */
namespace DordaTra
{
    public enum EBOMTableType
    {
        BOM_TABLE_TYPE_INDENTED_LIST = 3,
        BOM_TABLE_TYPE_PARTS_ONLY = 2,
        BOM_TABLE_TYPE_TOPLEVEL = 1,
        BOM_TABLE_TYPE_TOTAL_COUNT_PARTS = 4,
        BOM_TABLE_TYPE_UNDEFINED = 0
    }
}
