/*
 * Two command kinds with explicit values 1 and 2, so default(CommandKind), which is zero, is not a
 * named member.
 */
namespace Commands
{
    internal enum CommandKind
    {
        Primary = 1,
        Secondary = 2,
    }
}
