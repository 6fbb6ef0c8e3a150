/*
 * Integer codes for an extension operation mode and an import mode.
 */
namespace REX.DInventor2Robot
{
    public enum extMode : int
    {
        SAVE_RTD = 0,
        LOAD_RTD = 1,
        IMPORT_FROM_IFA = 2,
    }

    public enum impMode : int
    {
        CREATE_NEW = 0,
        UPDATE = 1,
    }
}
