/*
 * Declares a three-value ItemKind enum inside an internal static Options class.
 */
using REX.DSteelConnComponents;

namespace ComponentOptions
{
internal static class Options
{
public enum ItemKind
{
	Primary,
	Secondary,
	Tertiary
}
}
}
