' Picture element of a label that shows an image file named in a database row. In design,
' LoadWindowsControl shows a fixed resource image and the saved border. RefreshData then swaps in
' the file from the station's image directory. GetOptions and SetOptions keep only the border
' flag.
Imports System.IO

Public Class cEtiqDBImage
    Inherits cEtiqControl

    Private hasBorder As Boolean

    Public Shadows ReadOnly Property WindowsControl() As PictureBox
        Get
            Return CType(m_windowsCtrl, PictureBox)
        End Get
    End Property

    Public Sub New()
        MyBase.New()
        etiqCtrlType = ctrlTypeEnum.dbImage
    End Sub

    Public Overloads Sub RefreshData(ByVal row As C1.Data.C1DataRow)
        ' The previous image is kept so it can be disposed once replaced, releasing the bitmap's
        ' file handle and memory.
        Dim oldImage As System.Drawing.Image = WindowsControl.Image
        If row.Item(30) IsNot DBNull.Value Then
            ' Column 30 holds a file name relative to the image directory. A null value or a
            ' missing file clears the picture.
            Dim ImageFile As String = slBase.defs.MyPoste.ImageDirectory & "\" & CStr(row.Item(30))
            If File.Exists(ImageFile) Then
                WindowsControl.Image = New Bitmap(ImageFile)
            Else
                WindowsControl.Image = Nothing
            End If
        Else
            WindowsControl.Image = Nothing
        End If
        If oldImage IsNot Nothing AndAlso oldImage IsNot WindowsControl.Image Then oldImage.Dispose()
        ' On refresh the border is set whatever the saved hasBorder value.
        WindowsControl.BorderStyle = BorderStyle.FixedSingle
    End Sub

    Public Overrides Sub LoadWindowsControl(ByVal value As Control)
        MyBase.LoadWindowsControl(value)
        Dim pb As PictureBox = CType(value, PictureBox)
        pb.Image = My.Resources.model_32
        pb.SizeMode = PictureBoxSizeMode.Zoom
        If hasBorder Then
            pb.BorderStyle = BorderStyle.FixedSingle
        Else
            pb.BorderStyle = BorderStyle.None
        End If
    End Sub

    Public Overrides Sub PreserveWindowsControl()
        MyBase.PreserveWindowsControl()
        hasBorder = (Me.WindowsControl.BorderStyle = BorderStyle.FixedSingle)
    End Sub

    Public Overrides Function GetOptions() As String
        Return String.Format("{0}", hasBorder)
    End Function
    Public Overrides Sub SetOptions(ByVal dataStr As String)
        Dim tabData() As String = dataStr.Split("^"c)
        Try
            ' A missing or non-Boolean value leaves hasBorder unchanged.
            hasBorder = CBool(tabData(0))
        Catch ex As Exception
        End Try
    End Sub

End Class
