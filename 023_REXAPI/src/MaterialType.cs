/*
 * Lists material categories with explicit values; Other is zero and is therefore the default.
 */
namespace REX.API
{
    public enum MaterialType
    {
        Other = 0,
        Steel = 1,
        Concrete = 2,
        Wood = 3,
    }
}
