/*
 * Power-of-two values, so Low, Medium and High combine bitwise without clashing.
 */
namespace App.Levels
{
    enum LevelFlags : int
    {
        None = 0,
        Low = 1,
        Medium = 2,
        High = 4
    }
}
