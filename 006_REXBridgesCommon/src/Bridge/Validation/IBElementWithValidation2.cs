/*
 * Exposes the BElementValidator2 instance that an element carries.
 */
namespace REX.Bridges.Common.Bridge.Validation
{
  public interface IBElementWithValidation2
  {
    BElementValidator2 Validator { get; }
  }
}
