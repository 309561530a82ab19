''' <summary>
''' Selects default entries in the two Java style selectors when the control loads.
''' </summary>
Public Class WADctlConversionSetting

    Private Sub ctlSettingConversion_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Me.cmbJAVACODESTYLE.SelectedIndex = 0
        Me.cmbJAVACOMMENTSTYLE.SelectedIndex = 1
    End Sub

End Class
