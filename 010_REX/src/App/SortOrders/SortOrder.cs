/*
 * Values start at 1, so the default value 0 matches no member.
 */
namespace App.SortOrders
{
    enum SortOrder : int
    {
        Ascending = 1,
        Descending = 2,
        Neutral = 3,
        Custom = 4
    }
}
