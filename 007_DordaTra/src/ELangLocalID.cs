/*
 * Language codes run 0 to 9 and then 0x10, with LL_MAX at 0x11 just past the highest and -1 for
 * unknown. A range check against LL_MAX therefore also lets the unused values 10 to 15 through.
 */
namespace DordaTra
{
    public enum ELangLocalID
    {
        LL_AR_AE = 0x10,
        LL_DE_DE = 6,
        LL_EN_US = 1,
        LL_EN_US_NO_LANG_DLL = 0,
        LL_ES_ES = 8,
        LL_JA_JP = 4,
        LL_KO_KR = 5,
        LL_MAX = 0x11,
        LL_RU_RU = 7,
        LL_SV_SE = 9,
        LL_UNKNOWN_LANGUAGE = -1,
        LL_ZH_CN = 2,
        LL_ZH_TW = 3
    }
}
