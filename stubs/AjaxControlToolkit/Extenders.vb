' Stand-in for the AJAX Control Toolkit, which no package registry here serves. It holds only the
' extenders and properties that Step2.aspx uses: the calendar and the validator callout render
' nothing (the date is typed as M/d/yyyy and each validator shows its own message), and the
' watermark shows its text as the target text box's placeholder.
Imports System.Web.UI
Imports System.Web.UI.WebControls

Namespace AjaxControlToolkit

    Public MustInherit Class TargetedExtender
        Inherits Control

        Public Property TargetControlID As String
    End Class

    Public Class CalendarExtender
        Inherits TargetedExtender

        Public Property PopupButtonID As String
    End Class

    Public Class ValidatorCalloutExtender
        Inherits TargetedExtender
    End Class

    Public Class TextBoxWatermarkExtender
        Inherits TargetedExtender

        Public Property WatermarkText As String

        Protected Overrides Sub OnPreRender(ByVal e As System.EventArgs)
            MyBase.OnPreRender(e)
            CType(NamingContainer.FindControl(TargetControlID), TextBox).Attributes("placeholder") = WatermarkText
        End Sub
    End Class

End Namespace
