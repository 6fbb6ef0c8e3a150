// The program's own missing code: the type combo box of the module pages (Autodesk.REX.Controls.TypeComboBox),
// which offers the types of a part as pictures (ImageComboItem items, SetImageList). It is the image combo
// box of 010 (ImageComboControls.ImageComboBox) under the name the pages give it.
namespace Autodesk.REX.Controls
{
	internal class TypeComboBox : ImageComboControls.ImageComboBox
	{
	}
}
