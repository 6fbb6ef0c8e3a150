/*
 * Keeps a picture box and an image combo box in step with the connection elements chosen in the
 * extension's beam data. GetElemType reduces the selection flags, the beam type and the right
 * seat's type to one Data.ElemTypeC value. HasSeat and RefreshSeatImages branch on that value to
 * pick the preview picture and to fill the combo with either an L/T seat pair or a single image.
 * ApplySelectedSeat writes the combo choice back into both seats and then refreshes, so data and
 * display make one round trip. SetComboBox must be called before any refresh, since the combo
 * field starts out null.
 */
using System;
using System.Drawing;
using System.Windows.Forms;
using Autodesk.REX.Controls;
using Autodesk.REX.Common;

using REX.Common;
using REX.Common.Engine.Controls;
using ImageComboControls;
using REX.DSteelConnBeamData;
using App.Extensions;

namespace App.Dialogs
{
  partial class SeatImageEditor
  {

    #region Private const and member variables
    /// <summary>
    /// Cast from the extension passed to the constructor and used only to fetch the beam data once.
    /// </summary>
    private SteelConnectionExtension m_REXExt;

    private System.Windows.Forms.PictureBox m_Pict;
    private ImageComboBox m_CBElemType;

    /// <summary>
    /// Beam data fetched once in the constructor; every read of the selection and every write of a
    /// seat type goes through this same object.
    /// </summary>
    private REX.DSteelConnBeamData.Data m_BeamData;

    /// <summary>
    /// Preview picture resource names, indexed by the integer value of a Data.ElemTypeC; the
    /// constructor requires exactly m_nbElemType entries.
    /// </summary>
    private string[]              m_ArrImgPathElemType;
    private const int             m_nbElemType = 30;

    /// <summary>
    /// Resource names for combo images; the seat cases read fixed positions, while the default case
    /// reads the position equal to the element type value.
    /// </summary>
    private string[]              m_strTabCBElemType;
    #endregion

    #region Constructor
    /// <summary>
    /// The parameter m_Pict shadows the field of the same name, so the field is set through this.
    /// An img length other than m_nbElemType throws before any field except the picture box is set,
    /// and the cast of Ext throws if it is not a SteelConnectionExtension.
    /// </summary>
    public SeatImageEditor(REX.Common.REXExtension Ext, PictureBox m_Pict,
      string[] img, string[] combos)
    {
      this.m_Pict = m_Pict;

      if (img.Length != m_nbElemType)
        throw new Exception("I expected image list length: " + m_nbElemType
          + ", but very unfortunatelly the length I have is: " + img.Length);

      m_ArrImgPathElemType = img;
      m_strTabCBElemType = combos;
      m_REXExt = (SteelConnectionExtension)Ext;
      m_BeamData = this.m_REXExt.GetBeamData();
    }
    #endregion
    #region Member functions
    /// <summary>
    /// Only stores the combo, and the ref is never reassigned; RefreshSeatImages and
    /// ApplySelectedSeat use this field, so it must be set first.
    /// </summary>
    public void SetComboBox(ref ImageComboBox CBElemType)
    {
      m_CBElemType = CBElemType;
    }

    /// <summary>
    /// True for every seat layout, L or T, on web, flange or left web; this list has to match the
    /// seat cases in RefreshSeatImages. Throws through GetElemType when the selection is
    /// incoherent.
    /// </summary>
    public bool HasSeat()
    {
      switch (GetElemType())
      {
        case Data.ElemTypeC.plates_lseats_web:
        case Data.ElemTypeC.plates_lseats_flange:
        case Data.ElemTypeC.plates_tseats_web:
        case Data.ElemTypeC.plates_tseats_flange:
        case Data.ElemTypeC.lseats_web:
        case Data.ElemTypeC.lseats_flange:
        case Data.ElemTypeC.tseats_web:
        case Data.ElemTypeC.tseats_flange:
        case Data.ElemTypeC.angles_lseats_web:
        case Data.ElemTypeC.angles_lseats_flange:
        case Data.ElemTypeC.angles_tseats_web:
        case Data.ElemTypeC.angles_tseats_flange:
        case Data.ElemTypeC.lseats_web_left:
        case Data.ElemTypeC.plates_lseats_web_left:
        case Data.ElemTypeC.tseats_web_left:
        case Data.ElemTypeC.plates_tseats_web_left:
        case Data.ElemTypeC.angles_lseats_web_left:
        case Data.ElemTypeC.angles_tseats_web_left:

          return true;
      }

      return false;
    }
    public void RefreshSeatImages()
    {
      // Visibility is only switched on here; with no seat the combo keeps whatever visibility it
      // already had.
      if (HasSeat())
        m_CBElemType.Visible = true;

      // Items are cleared on every call, so repeated refreshes do not accumulate entries.
      m_CBElemType.Items.Clear();
      m_CBElemType.GetImageList().ImageSize = new Size(55, 55);
      m_CBElemType.GetImageList().Dispose();

      Data.ElemTypeC iElemType = GetElemType();

      // The preview uses the element type's integer value as an index into the image name list,
      // which the constructor holds to m_nbElemType entries.
      m_Pict.BackgroundImage = (Image)((Bitmap)REX.DSteelConnB2C.Properties.Resources.
                                                     Manager.GetObject(
                                          m_ArrImgPathElemType[(int)iElemType]));
      // Shorthand for the resource manager lookup that every case below uses.
      ResourceLookup resEv = REX.DSteelConnB2C.Properties.Resources.
                                                                 Manager.GetObject;
      // Each seat case adds two images, item 0 for the L seat and item 1 for the T seat; the
      // second switch and ApplySelectedSeat both rely on this order. Web, left web and flange
      // variants each read their own pair of name positions.
      switch (iElemType)
      {
        // plates_seats
        case Data.ElemTypeC.plates_lseats_web:
        case Data.ElemTypeC.plates_tseats_web:
          {
            m_CBElemType.GetImageList().Images.Add((Bitmap)resEv(m_strTabCBElemType[14]));
            m_CBElemType.GetImageList().Images.Add((Bitmap)resEv(m_strTabCBElemType[16]));
            m_CBElemType.Items.Add(new ImageComboItem(0));
            m_CBElemType.Items.Add(new ImageComboItem(1));
            break;
          }
        // web_seats
        case Data.ElemTypeC.lseats_web:
        case Data.ElemTypeC.tseats_web:
          {
            m_CBElemType.GetImageList().Images.Add((Bitmap)resEv(m_strTabCBElemType[4]));
            m_CBElemType.GetImageList().Images.Add((Bitmap)resEv(m_strTabCBElemType[6]));
            m_CBElemType.Items.Add(new ImageComboItem(0));
            m_CBElemType.Items.Add(new ImageComboItem(1));
            break;
          }
        // angles_seats
        case Data.ElemTypeC.angles_lseats_web:
        case Data.ElemTypeC.angles_tseats_web:
          {
            m_CBElemType.GetImageList().Images.Add((Bitmap)resEv(m_strTabCBElemType[8]));
            m_CBElemType.GetImageList().Images.Add((Bitmap)resEv(m_strTabCBElemType[10]));
            m_CBElemType.Items.Add(new ImageComboItem(0));
            m_CBElemType.Items.Add(new ImageComboItem(1));
            break;
          }
        // plates_seats
        case Data.ElemTypeC.plates_lseats_web_left:
        case Data.ElemTypeC.plates_tseats_web_left:
          {
            m_CBElemType.GetImageList().Images.Add((Bitmap)resEv(m_strTabCBElemType[27]));
            m_CBElemType.GetImageList().Images.Add((Bitmap)resEv(m_strTabCBElemType[28]));
            m_CBElemType.Items.Add(new ImageComboItem(0));
            m_CBElemType.Items.Add(new ImageComboItem(1));
            break;
          }
        // web_seats
        case Data.ElemTypeC.lseats_web_left:
        case Data.ElemTypeC.tseats_web_left:
          {
            m_CBElemType.GetImageList().Images.Add((Bitmap)resEv(m_strTabCBElemType[22]));
            m_CBElemType.GetImageList().Images.Add((Bitmap)resEv(m_strTabCBElemType[23]));
            m_CBElemType.Items.Add(new ImageComboItem(0));
            m_CBElemType.Items.Add(new ImageComboItem(1));
            break;
          }
        // angles_seats
        case Data.ElemTypeC.angles_lseats_web_left:
        case Data.ElemTypeC.angles_tseats_web_left:
          {
            m_CBElemType.GetImageList().Images.Add((Bitmap)resEv(m_strTabCBElemType[24]));
            m_CBElemType.GetImageList().Images.Add((Bitmap)resEv(m_strTabCBElemType[25]));
            m_CBElemType.Items.Add(new ImageComboItem(0));
            m_CBElemType.Items.Add(new ImageComboItem(1));
            break;
          }
        // flange_seats
        case Data.ElemTypeC.lseats_flange:
        case Data.ElemTypeC.tseats_flange:
          {
            m_CBElemType.GetImageList().Images.Add((Bitmap)resEv(m_strTabCBElemType[5]));
            m_CBElemType.GetImageList().Images.Add((Bitmap)resEv(m_strTabCBElemType[7]));
            m_CBElemType.Items.Add(new ImageComboItem(0));
            m_CBElemType.Items.Add(new ImageComboItem(1));
            break;
          }
        // plates_seats
        case Data.ElemTypeC.plates_lseats_flange:
        case Data.ElemTypeC.plates_tseats_flange:
          {
            m_CBElemType.GetImageList().Images.Add((Bitmap)resEv(m_strTabCBElemType[15]));
            m_CBElemType.GetImageList().Images.Add((Bitmap)resEv(m_strTabCBElemType[17]));
            m_CBElemType.Items.Add(new ImageComboItem(0));
            m_CBElemType.Items.Add(new ImageComboItem(1));
            break;
          }
        // angles_seats
        case Data.ElemTypeC.angles_lseats_flange:
        case Data.ElemTypeC.angles_tseats_flange:
          {
            m_CBElemType.GetImageList().Images.Add((Bitmap)resEv(m_strTabCBElemType[9]));
            m_CBElemType.GetImageList().Images.Add((Bitmap)resEv(m_strTabCBElemType[11]));
            m_CBElemType.Items.Add(new ImageComboItem(0));
            m_CBElemType.Items.Add(new ImageComboItem(1));
            break;
          }
        // Layouts without a seat get one image, taken at the position equal to the element type
        // value, and a single item.
        default:
          {
            m_CBElemType.GetImageList().Images.Add((Bitmap)resEv(m_strTabCBElemType[(int)iElemType]));
            m_CBElemType.Items.Add(new ImageComboItem(0));
            break;
          }
      }

      // Selects the item matching the current seat. For example, tseats_flange selects index 1,
      // which is the T image added second above.
      switch (iElemType)
      {
        case Data.ElemTypeC.lseats_web:
        case Data.ElemTypeC.lseats_flange:
        case Data.ElemTypeC.angles_lseats_web:
        case Data.ElemTypeC.angles_lseats_flange:
        case Data.ElemTypeC.plates_lseats_web:
        case Data.ElemTypeC.plates_lseats_flange:
        case Data.ElemTypeC.lseats_web_left:
        case Data.ElemTypeC.angles_lseats_web_left:
        case Data.ElemTypeC.plates_lseats_web_left:
          m_CBElemType.SelectedIndex = 0;
          break;
        case Data.ElemTypeC.tseats_web:
        case Data.ElemTypeC.tseats_flange:
        case Data.ElemTypeC.angles_tseats_web:
        case Data.ElemTypeC.angles_tseats_flange:
        case Data.ElemTypeC.plates_tseats_web:
        case Data.ElemTypeC.plates_tseats_flange:
        case Data.ElemTypeC.tseats_web_left:
        case Data.ElemTypeC.angles_tseats_web_left:
        case Data.ElemTypeC.plates_tseats_web_left:
          m_CBElemType.SelectedIndex = 1;
          break;
        // Layouts without a seat have only item 0.
        default:
          m_CBElemType.SelectedIndex = 0;
          break;
      }
    }

    /// <summary>
    /// Index 0 means an L seat and any other index means a T seat, matching the item order built in
    /// RefreshSeatImages.
    /// </summary>
    public void ApplySelectedSeat()
    {
      int indexCBElt = m_CBElemType.SelectedIndex;
      // Both seats get the same type because GetElemType reads only the right seat; when no seat
      // is selected, nothing is written.
      if (m_BeamData.Selection.seat)
      {
        m_BeamData.SeatRight.seatType = (indexCBElt == 0 ? Data.SeatsParams.SeatType.seatL
                                                         : Data.SeatsParams.SeatType.seatT);
        m_BeamData.SeatLeft.seatType = (indexCBElt == 0 ? Data.SeatsParams.SeatType.seatL
                                                        : Data.SeatsParams.SeatType.seatT);
      }
      // Rebuilds the combo from the data just written, which reselects the same item.
      RefreshSeatImages();
    }
    /// <summary>
    /// Rules are tested in order and the first match wins, so an angle and a plate with no
    /// stiffener or seat give angles_web. If no rule matches, the method throws: for example, a
    /// flange beam with seat, plate and stiffener fails the plate-seat rules on the stiffener and
    /// the other seat rules on the plate.
    /// </summary>
    public Data.ElemTypeC GetElemType()
    {
      bool existAngle = m_BeamData.Selection.angle;
      bool existPlate = m_BeamData.Selection.plate;
      bool existStiff = m_BeamData.Selection.stiff;
      bool existSeat = m_BeamData.Selection.seat;
      // Only the right seat's type decides between L and T.
      Data.SeatsParams.SeatType seatType = m_BeamData.SeatRight.seatType;

      if (m_BeamData.Selection.beamType == Data.SelectionParams.BeamType.web 
        && ! m_BeamData.Selection.beamExistLeft)
      {
        if (existAngle && !existStiff && !existSeat)
          return Data.ElemTypeC.angles_web;
        if (existAngle && existStiff && !existSeat)
          return Data.ElemTypeC.angles_brackets_web;
        if ( existPlate && ! existAngle && ! existStiff && ! existSeat)
          return Data.ElemTypeC.plates_web;
        if ( existPlate && existStiff && ! existSeat)
          return Data.ElemTypeC.plates_brackets_web;
        if (existSeat && existPlate && seatType == Data.SeatsParams.SeatType.seatL && !existStiff)
          return Data.ElemTypeC.plates_lseats_web;
        if (existSeat && existPlate && seatType == Data.SeatsParams.SeatType.seatT && !existStiff)
          return Data.ElemTypeC.plates_tseats_web;
        if (existSeat && seatType == Data.SeatsParams.SeatType.seatL && !existAngle && !existPlate)
          return Data.ElemTypeC.lseats_web;
        if (existSeat && seatType == Data.SeatsParams.SeatType.seatT && !existAngle && !existPlate)
          return Data.ElemTypeC.tseats_web;
        if (existSeat && seatType == Data.SeatsParams.SeatType.seatL && existAngle && !existPlate)
          return Data.ElemTypeC.angles_lseats_web;
        if (existSeat && seatType == Data.SeatsParams.SeatType.seatT && existAngle && !existPlate)
          return Data.ElemTypeC.angles_tseats_web;
      }
      // Same rules as the branch above, giving the _left variants when a beam exists on the left.
      if (m_BeamData.Selection.beamType == Data.SelectionParams.BeamType.web 
        && m_BeamData.Selection.beamExistLeft)
      {
        if (existAngle && !existStiff && !existSeat)
          return Data.ElemTypeC.angles_web_left;
        if (existAngle && existStiff  && !existSeat)
          return Data.ElemTypeC.angles_brackets_web_left;
        if ( existPlate && ! existAngle && ! existStiff && ! existSeat)
          return Data.ElemTypeC.plates_web_left;
        if ( existPlate && existStiff && ! existSeat)
          return Data.ElemTypeC.plates_brackets_web_left;
        if (existSeat && existPlate && seatType == Data.SeatsParams.SeatType.seatL &&
          ! existStiff)
          return Data.ElemTypeC.plates_lseats_web_left;
        if (existSeat && existPlate && seatType == Data.SeatsParams.SeatType.seatT && 
          ! existStiff)
          return Data.ElemTypeC.plates_tseats_web_left;
        if (existSeat && seatType == Data.SeatsParams.SeatType.seatL && !existAngle && !existPlate)
          return Data.ElemTypeC.lseats_web_left;
        if (existSeat && seatType == Data.SeatsParams.SeatType.seatT && !existAngle && !existPlate)
          return Data.ElemTypeC.tseats_web_left;
        if (existSeat && seatType == Data.SeatsParams.SeatType.seatL && existAngle && !existPlate)
          return Data.ElemTypeC.angles_lseats_web_left;
        if (existSeat && seatType == Data.SeatsParams.SeatType.seatT && existAngle && !existPlate)
          return Data.ElemTypeC.angles_tseats_web_left;
      }

      // Flange beams ignore beamExistLeft and have no left variants.
      if ( m_BeamData.Selection.beamType == Data.SelectionParams.BeamType.flange)
      {
        if (existAngle && !existStiff && ! existSeat)
          return Data.ElemTypeC.angles_flange;
        if (existAngle && existStiff && !existSeat)
          return Data.ElemTypeC.angles_brackets_flange;
        if ( existPlate && ! existAngle && ! existStiff && ! existSeat)
          return Data.ElemTypeC.plates_flange;
        if ( existPlate && existStiff && ! existSeat)
          return Data.ElemTypeC.plates_brackets_flange;
        if (existSeat && existPlate && seatType == Data.SeatsParams.SeatType.seatL && !existStiff)
          return Data.ElemTypeC.plates_lseats_flange;
        if (existSeat && existPlate && seatType == Data.SeatsParams.SeatType.seatT && !existStiff)
          return Data.ElemTypeC.plates_tseats_flange;
        if (existSeat && seatType == Data.SeatsParams.SeatType.seatL && ! existAngle && !existPlate)
          return Data.ElemTypeC.lseats_flange;
        if (existSeat && seatType == Data.SeatsParams.SeatType.seatT &&! existAngle && !existPlate)
          return Data.ElemTypeC.tseats_flange;
        if (existSeat && seatType == Data.SeatsParams.SeatType.seatL && existAngle && !existPlate)
          return Data.ElemTypeC.angles_lseats_flange;
        if (existSeat && seatType == Data.SeatsParams.SeatType.seatT && existAngle && !existPlate)
          return Data.ElemTypeC.angles_tseats_flange;
      }

      throw new Exception ("Incoherent Data.Selection fields");
    }
    #endregion
  } // class SeatImageEditor
} // namespace App.Dialogs
