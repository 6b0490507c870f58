Option Strict Off
Option Explicit On

''' <summary>
''' Turns a bitmap into the OLE picture Inventor takes as a button icon. The conversion is AxHost's
''' protected shared GetIPictureDispFromPicture, hence the base class; no ActiveX control is ever
''' created. AxHost parses the clsid in its constructor, so it must be a valid Guid ("" throws).
''' </summary>
Friend Class IconConverter
    Inherits System.Windows.Forms.AxHost

    Public Sub New()
        MyBase.New("00000000-0000-0000-0000-000000000000")
    End Sub

    Public Function GetIconDisp(ByVal image As System.Drawing.Image) As Inventor.IPictureDisp
        Return GetIPictureDispFromPicture(image)
    End Function
End Class
