/*
 * Program identifiers 1 to 3, with NotSet as 0, the default value.
 */
namespace REX.DReinfColumn
{
    public enum eSourceProgram
    {
        NotSet  = 0,
        RST     = 1,
        RSA     = 2,
        SOLRADEX     = 3
    }
}
