' Lets the user pick Slovak or English with two radio buttons and relabels the form's button,
' label and title in that language through MultiLanguageStrings.
Option Explicit On
Option Strict On

Public Class LanguageForm

    Private MLS As New MultiLanguageStrings()
    Private _Language As Char
#Region "Language routines"
    ''' <summary>
    ''' Stores the first character of value as the language code and reads each caption again, so
    ''' the texts follow the chosen language.
    ''' </summary>
    Private Sub LocalSetLanguage(ByVal value As String)
        _Language = CChar(value)
        MLS.SetLanguage = _Language
        ButtonContinue.Text = MLS("ButtonContinue")
        LabelDalsadex.Text = MLS("LDalsadex")
        Me.Text = MLS("FormAD")
    End Sub

    Public WriteOnly Property SetLanguage() As String
        Set(ByVal Value As String)
            LocalSetLanguage(Value)
            ' Any value other than "S" checks the English button; checking a button can raise
            ' CheckedChanged, which applies that button's letter again through the handlers below.
            If Value = "S" Then
                RBSlovak.Checked = True
            Else
                RBEnglish.Checked = True
            End If
        End Set
    End Property

    ''' <summary>
    ''' The handlers do not test Checked, and CheckedChanged is raised when a button is unchecked as
    ''' well as when it is checked.
    ''' </summary>
    Private Sub RBSlovak_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles RBSlovak.CheckedChanged
        LocalSetLanguage("S")
    End Sub

    Private Sub RBEnglish_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles RBEnglish.CheckedChanged
        LocalSetLanguage("E")
    End Sub
#End Region
End Class
