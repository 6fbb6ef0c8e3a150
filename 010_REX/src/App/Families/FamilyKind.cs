/*
 * Names four kinds with consecutive values from 0 to 3.
 */
namespace App.Families
{
    enum FamilyKind
    {
        Families = 0,
        Familly = 1,
        Category = 2,
        Language = 3
    }
}
