/*
 * Thirteen distinct statuses numbered 0 to 12; 0xb and 0xc are just 11 and 12.
 */
namespace App.Statuses
{
    enum StatusCode
    {
        Pending = 0,
        Queued = 1,
        Running = 2,
        Paused = 3,
        Cancelled = 4,
        Failed = 5,
        Succeeded = 6,
        Skipped = 7,
        TimedOut = 8,
        Blocked = 9,
        Retrying = 10,
        Waiting = 0xb,
        Archived = 0xc
    }
}
