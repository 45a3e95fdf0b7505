Imports System.Drawing.Text

''' <summary>
''' Asks the Text tool for its text, font family, size and style.
''' </summary>
Partial Public Class TextInputDialog
    Inherits CommercialFormBase

    Public ReadOnly Property EnteredText As String
        Get
            Return txtText.Text
        End Get
    End Property

    Public ReadOnly Property SelectedFontFamily As String
        Get
            ' The combo box holds family-name strings, so this is Nothing when no item is
            ' selected.
            Return CStr(cboFontFamily.SelectedItem)
        End Get
    End Property

    Public ReadOnly Property SelectedFontSize As Single
        Get
            Return CSng(numFontSize.Value)
        End Get
    End Property

    Public ReadOnly Property SelectedFontStyle As FontStyle
        Get
            ' Each unchecked box adds FontStyle.Regular, whose value is zero, so the Or combines
            ' only the checked styles. For example, Bold and Underline together give Bold Or
            ' Underline.
            Return If(chkBold.Checked, FontStyle.Bold, FontStyle.Regular) Or If(chkItalic.Checked, FontStyle.Italic, FontStyle.Regular) Or If(chkUnderline.Checked, FontStyle.Underline, FontStyle.Regular)
        End Get
    End Property

    Public Sub New(initialFontFamily As String, initialFontSize As Single)
        InitializeComponent()
        FuturisticThemeService.ApplyToForm(Me)
        Using installed As New InstalledFontCollection()
            cboFontFamily.Items.AddRange(installed.Families.Select(Function(f) CObj(f.Name)).ToArray())
        End Using
        ' An unknown family falls back to the system's default sans-serif family.
        Dim index = cboFontFamily.FindStringExact(initialFontFamily)
        ' When the generic sans-serif name is also missing from the list, FindStringExact returns
        ' -1 and Math.Max turns it into 0, which selects the first installed family.
        cboFontFamily.SelectedIndex = If(index >= 0, index, Math.Max(0, cboFontFamily.FindStringExact(FontFamily.GenericSansSerif.Name)))
        ' The size is clamped to the control's own limits, because assigning a Value outside
        ' Minimum–Maximum throws an exception.
        numFontSize.Value = Math.Clamp(CDec(initialFontSize), numFontSize.Minimum, numFontSize.Maximum)
    End Sub

    Private Sub btnOK_Click(sender As Object, e As EventArgs) Handles btnOK.Click
        If String.IsNullOrWhiteSpace(txtText.Text) Then
            MessageBox.Show(Me, "Enter the text to place before continuing.", Text, MessageBoxButtons.OK, MessageBoxIcon.Information)
        ElseIf cboFontFamily.SelectedItem Is Nothing OrElse Not New FontFamily(SelectedFontFamily).IsStyleAvailable(SelectedFontStyle) Then
            MessageBox.Show(Me, "The chosen font does not offer this style. Choose another font or style.", Text, MessageBoxButtons.OK, MessageBoxIcon.Information)
        Else
            ' The OK button has no DialogResult of its own, so the dialog closes only with valid text.
            DialogResult = DialogResult.OK
        End If
    End Sub
End Class
