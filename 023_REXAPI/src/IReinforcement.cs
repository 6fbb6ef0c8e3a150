/*
 * Definition is typed as object, so callers must cast it to the concrete type they expect.
 */
namespace REX.API
{
    public interface IReinforcement
    {
        object Definition { get; }
    }
}
