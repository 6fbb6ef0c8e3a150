/*
 * Declares an error type built from a message string; it holds no members.
 */
namespace Errors
{
  internal class ModelError
  {
    public ModelError(string Message)
    {
    }
  }
}
