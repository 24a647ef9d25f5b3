''' <summary>
''' Base of the page helpers; the form imports it for its nested names, none of which it uses.
''' </summary>
Namespace Global.NSDCtrl
    Public Class NSD_BasePageClass
    End Class
End Namespace
