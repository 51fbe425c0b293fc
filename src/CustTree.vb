''' <summary>
''' A tree view whose native control is created with node tooltips switched off.
''' </summary>
Public Class CustTree : Inherits TreeView

    Private Const TVS_NOTOOLTIPS As Integer = &H80

    Protected Overrides ReadOnly Property CreateParams() As CreateParams
        Get
            Dim thisCreateParams As CreateParams = MyBase.CreateParams
            ' The style bit takes effect when the control's handle is created.
            thisCreateParams.Style = thisCreateParams.Style Or TVS_NOTOOLTIPS
            Return thisCreateParams
        End Get

    End Property
End Class
