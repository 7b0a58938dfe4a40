/*
 * Three assembly states numbered 0 to 2; an unset value defaults to tri-state.
 */
namespace DordaTra
{
    public enum EAssemblyState
    {
        BOM_ASSY_TRISTATE = 0,
        BOM_ASSY_EXPAND = 1,
        BOM_ASSY_TREAT_AS_PART = 2
    }
}
