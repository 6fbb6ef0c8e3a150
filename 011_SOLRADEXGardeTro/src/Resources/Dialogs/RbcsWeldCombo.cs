/*
 * A drop-down-list combo box whose rows are drawn as weld symbol pictures. The constructor loads
 * thirteen resource images into an ImageList and switches to fixed owner drawing. OnDrawItem then
 * paints the image whose index equals the row's position. Callers supply the items, and their text
 * is not drawn here.
 */
using System;
using System.Drawing;
using System.Windows.Forms;

using SOLRADEX.GardeTro.Resources.Strings;
//----------------------------------------------------
namespace  SOLRADEX.GardeTro.Resources.Dialogs
{
    public class RbcsWeldCombo : ComboBox
    {
       private ImageList imgList = new ImageList();
       //--------------------------------------------
       public RbcsWeldCombo()
       {
            // Images added after this are stored at 30 by 41 pixels.
            imgList.ImageSize = new Size(30 ,41);
            imgList.Images.Add(RbcsRes.WeldSymbol01);
            imgList.Images.Add(RbcsRes.WeldSymbol02);
            imgList.Images.Add(RbcsRes.WeldSymbol03);
            imgList.Images.Add(RbcsRes.WeldSymbol04);
            imgList.Images.Add(RbcsRes.WeldSymbol05);
            imgList.Images.Add(RbcsRes.WeldSymbol06);
            imgList.Images.Add(RbcsRes.WeldSymbol07);
            imgList.Images.Add(RbcsRes.WeldSymbol08);
            imgList.Images.Add(RbcsRes.WeldSymbol09);
            imgList.Images.Add(RbcsRes.WeldSymbol10);
            imgList.Images.Add(RbcsRes.WeldSymbol11);
            imgList.Images.Add(RbcsRes.WeldSymbol12);
            imgList.Images.Add(RbcsRes.WeldSymbol13);

            this.DropDownStyle = ComboBoxStyle.DropDownList;
            this.DrawMode = DrawMode.OwnerDrawFixed;
            // With OwnerDrawFixed every row uses this one height, 41, so each row fits one symbol.
            this.ItemHeight = imgList.ImageSize.Height;
            this.Size = new Size(20 , 40);
       }
       //--------------------------------------------
        protected override void OnDrawItem(DrawItemEventArgs ea)
        {
            ea.DrawBackground();
            Rectangle rec = ea.Bounds;
            try
            {
                // Index is -1 when there is no item to draw; any exception from Draw is swallowed,
                // leaving the row with only its background.
                if (ea.Index > -1)
                {
                    imgList.Draw(ea.Graphics, rec.Left, rec.Top, ea.Index);
                }
                
            }
            catch
            {
            }
            // Raises the DrawItem event so outside handlers can still draw over the image.
            base.OnDrawItem(ea);    
        }


       
    }
}
