' Converts points, vectors, lengths and areas between RST and RSA coordinates through one shared
' instance. A point going to RSA is shifted by the stored offset and then scaled by m_mPerFoot.
' Going back, it is divided by m_mPerFoot and the offset is subtracted, so each pair is an exact
' inverse while the offset stays the same. Vectors and lengths are only scaled, areas are scaled
' by the square of the scale, and directions pass through unchanged. SetRST2RSAOffset must be
' called on the same instance that later converts points.
Option Compare Text
Option Explicit On

Imports Autodesk.Revit.DB

Namespace REX.DRevit2Robot
Public Class clTransform

   'Scale from Revit to Robot

   'transformations between axis: RST - Revit Structure, RSA - Robot Structural Analysis
   'units: RST - ft, RSA - m

   'Offsets
   Public Sub New()
   End Sub
   ''' <summary>
   ''' Created on first access. The public constructor still allows separate instances, each with
   ''' its own offset starting at zero.
   ''' </summary>
   Public Shared ReadOnly Property Instance() As clTransform
      Get
         If kp Is Nothing Then
            kp = New clTransform()
         End If
         Return kp
      End Get
   End Property

   ''' <summary>
   ''' Offset in RST units, added before scaling.
   ''' </summary>
   Private m_OffsetXrst2rsa As Double = 0.0#
   Private m_OffsetYrst2rsa As Double = 0.0#
   Private m_OffsetZrst2rsa As Double = 0.0#
   'Scale
   Private m_mPerFoot As Double = 0.3048

   Private Shared kp As clTransform
   ''' <summary>
   ''' Only X and Y are taken and Z is always reset to 0, so elevations convert by scale alone.
   ''' </summary>
   Public Sub SetRST2RSAOffset(ByVal pointRST As Autodesk.Revit.DB.XYZ)
      m_OffsetXrst2rsa = pointRST.X
      m_OffsetYrst2rsa = pointRST.Y
      m_OffsetZrst2rsa = 0
   End Sub
   Public Function GetRST2RSAOffset() As Autodesk.Revit.DB.XYZ
      Dim retval As Autodesk.Revit.DB.XYZ
      retval = New XYZ(m_OffsetXrst2rsa, m_OffsetYrst2rsa, m_OffsetZrst2rsa)
      Return retval
   End Function

   '----------------------------------------------------
   '-- RSA to RST ------------------------------------
   'Offset, scale tranformation (RSA -> RST) + transition RST->RSA
   Public Sub PointRSA2RST(ByVal pointRSA As Autodesk.Revit.DB.XYZ, _
               ByRef xRST As Double, ByRef yRST As Double, ByRef zRST As Double)
      ' Example with an X offset of 10: RSA x of 3.048 gives 3.048 / 0.3048 - 10 = 0.
      xRST = pointRSA.X / m_mPerFoot - m_OffsetXrst2rsa
      yRST = pointRSA.Y / m_mPerFoot - m_OffsetYrst2rsa
      zRST = pointRSA.Z / m_mPerFoot - m_OffsetZrst2rsa
   End Sub
   ''' <summary>
   ''' Same formula as above, with coordinates passed separately.
   ''' </summary>
   Public Sub PointRSA2RST(ByVal xRSA As Double, ByVal yRSA As Double, ByVal zRSA As Double, _
               ByRef xRST As Double, ByRef yRST As Double, ByRef zRST As Double)
      xRST = xRSA / m_mPerFoot - m_OffsetXrst2rsa
      yRST = yRSA / m_mPerFoot - m_OffsetYrst2rsa
      zRST = zRSA / m_mPerFoot - m_OffsetZrst2rsa
   End Sub
   Public Function PointRSA2RST(ByVal xRSA As Double, ByVal yRSA As Double, ByVal zRSA As Double) As Autodesk.Revit.DB.XYZ
      Dim retval As Autodesk.Revit.DB.XYZ
      retval = New XYZ(xRSA, yRSA, zRSA) / m_mPerFoot - New XYZ(m_OffsetXrst2rsa, m_OffsetYrst2rsa, m_OffsetZrst2rsa)
      Return retval
   End Function
   Public Function PointRSA2RST(ByVal pointRSA As Autodesk.Revit.DB.XYZ) As Autodesk.Revit.DB.XYZ
      Dim retval As Autodesk.Revit.DB.XYZ
      retval = pointRSA / m_mPerFoot - New XYZ(m_OffsetXrst2rsa, m_OffsetYrst2rsa, m_OffsetZrst2rsa)
      Return retval
   End Function
   'Just scale transformation
   Public Sub VectorRSA2RST(ByVal xRSA As Double, ByVal yRSA As Double, ByVal zRSA As Double, _
               ByRef xRST As Double, ByRef yRST As Double, ByRef zRST As Double)
      ' Vectors skip the offset because it cancels out between two points.
      xRST = xRSA / m_mPerFoot
      yRST = yRSA / m_mPerFoot
      zRST = zRSA / m_mPerFoot
   End Sub
   Public Function LengthRSA2RST(ByVal lengthRSA As Double) As Double
      Dim retval As Double
      retval = lengthRSA / m_mPerFoot
      Return retval
   End Function
   ''' <summary>
   ''' Divides by the square of the scale, so 1 m² gives about 10.76 ft².
   ''' </summary>
   Public Function SurfaceRSA2RST(ByVal surfaceRSA As Double) As Double
      Dim retval As Double
      retval = surfaceRSA / (m_mPerFoot * m_mPerFoot)
      Return retval
   End Function
   '---------------------------------------------
   '-- RST to RSA -------------------------------
   'Offset, scale tranformation (RST -> RSA) + transition RSA->RST
   Public Function PointRST2RSA(ByVal pointRST As Autodesk.Revit.DB.XYZ) As Autodesk.Revit.DB.XYZ
      Dim retval As Autodesk.Revit.DB.XYZ
      ' Example with an X offset of 10: RST x of 0 gives (0 + 10) * 0.3048 = 3.048 m.
      retval = (pointRST + New XYZ(m_OffsetXrst2rsa, m_OffsetYrst2rsa, m_OffsetZrst2rsa)) * m_mPerFoot
      Return retval
   End Function
   Public Sub PointRST2RSA(ByVal pointRST As Autodesk.Revit.DB.XYZ, _
             ByRef xRSA As Double, ByRef yRSA As Double, ByRef zRSA As Double)
      xRSA = (pointRST.X + m_OffsetXrst2rsa) * m_mPerFoot
      yRSA = (pointRST.Y + m_OffsetYrst2rsa) * m_mPerFoot
      zRSA = (pointRST.Z + m_OffsetZrst2rsa) * m_mPerFoot
   End Sub
   Public Sub PointRST2RSA(ByVal xRST As Double, ByVal yRST As Double, ByVal zRST As Double, _
             ByRef xRSA As Double, ByRef yRSA As Double, ByRef zRSA As Double)
      xRSA = (xRST + m_OffsetXrst2rsa) * m_mPerFoot
      yRSA = (yRST + m_OffsetYrst2rsa) * m_mPerFoot
      zRSA = (zRST + m_OffsetZrst2rsa) * m_mPerFoot
   End Sub
   'Just scale transformation
   Public Sub VectorRST2RSA(ByVal xRST As Double, ByVal yRST As Double, ByVal zRST As Double, _
      ByRef xRSA As Double, ByRef yRSA As Double, ByRef zRSA As Double)
      xRSA = xRST * m_mPerFoot
      yRSA = yRST * m_mPerFoot
      zRSA = zRST * m_mPerFoot
   End Sub

   ''' <summary>
   ''' Components are copied unchanged because a direction carries no length unit. A non-unit vector
   ''' therefore keeps its RST length.
   ''' </summary>
   Public Sub DirectionRST2RSA(ByVal directionRST As Autodesk.Revit.DB.XYZ, _
      ByRef xRSA As Double, ByRef yRSA As Double, ByRef zRSA As Double)
      xRSA = directionRST.X
      yRSA = directionRST.Y
      zRSA = directionRST.Z
   End Sub
   Public Function LengthRST2RSA(ByVal lengthRST As Double) As Double
      Dim retval As Double
      retval = lengthRST * m_mPerFoot
      Return retval
   End Function
   ''' <summary>
   ''' Returns the converted area and also writes it to surfaceRSA. For example, 1 ft² gives
   ''' 0.09290304 m².
   ''' </summary>
   Public Function SurfaceRST2RSA(ByVal surfaceRST As Double, ByRef surfaceRSA As Double) As Double
      Dim retval As Double
      retval = surfaceRST * (m_mPerFoot * m_mPerFoot)
      surfaceRSA = retval
      Return retval
   End Function
End Class
End Namespace
