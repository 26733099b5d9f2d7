Option Explicit On

''' <summary>
''' Dialog that shows every public field of a MetaDatosCAPRA, each in a text box beside a label
''' with its name, and lets the user change them.
''' </summary>
Public Class frmDisplay
    Inherits Form

#Region "Public properties in this object"

    'The record the form works on, a copy of the one it was filled with
    Public locMetaDatos As New MetaDatosCAPRA

#End Region

#Region "Controls in this object"

    'One text box for each public field of MetaDatosCAPRA, in the order the class declares them
    Private Cajas As New List(Of TextBox)
    Private WithEvents btnOK As New Button

#End Region

#Region "Subroutines in this object"

    ''' <summary>
    ''' Builds a label and a text box for each public field of MetaDatosCAPRA, and the OK button.
    ''' </summary>
    Public Sub New()
        Dim Fila As Integer = 10
        For Each Campo In GetType(MetaDatosCAPRA).GetFields()
            Controls.Add(New Label With {.Text = Campo.Name, .AutoSize = True, .Location = New Point(10, Fila + 3)})
            Dim Caja As New TextBox With {.Name = Campo.Name, .Width = 400, .Location = New Point(160, Fila)}
            Controls.Add(Caja)
            Cajas.Add(Caja)
            Fila += 26
        Next
        btnOK.Text = "OK"
        btnOK.Location = New Point(485, Fila + 4)
        Controls.Add(btnOK)
        AcceptButton = btnOK

        Text = "Metadata"
        AutoScroll = True
        ClientSize = New Size(590, Math.Min(Fila + 40, 700))
        StartPosition = FormStartPosition.CenterScreen
    End Sub

    ''' <summary>
    ''' Makes every text box read-only: the record can be looked at, not changed.
    ''' </summary>
    Public Sub desHabilitarControles()
        For Each Caja In Cajas
            Caja.ReadOnly = True
        Next
    End Sub

    ''' <summary>
    ''' Copies the metadata into locMetaDatos and shows every field in its text box.
    ''' </summary>
    ''' <param name="MD">The metadata to show</param>
    Public Sub mostrarDatosFormulario(ByVal MD As MetaDatosCAPRA)
        locMetaDatos.IgualaCon(MD)
        For Each Caja In Cajas
            Caja.Text = CStr(GetType(MetaDatosCAPRA).GetField(Caja.Name).GetValue(locMetaDatos))
        Next
    End Sub

    ''' <summary>
    ''' Stores the text boxes back into locMetaDatos and closes the form. A bound that is not a
    ''' number stores nothing: a message names the field and the form stays open.
    ''' </summary>
    Private Sub btnOK_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnOK.Click
        Dim Nuevo As New MetaDatosCAPRA
        For Each Caja In Cajas
            Dim Campo = GetType(MetaDatosCAPRA).GetField(Caja.Name)
            If Campo.FieldType Is GetType(Double) Then
                Dim Valor As Double
                If Not Double.TryParse(Caja.Text, Valor) Then
                    MessageBox.Show(Campo.Name & " must be a number", Text)
                    Exit Sub
                End If
                Campo.SetValue(Nuevo, Valor)
            Else
                Campo.SetValue(Nuevo, Caja.Text)
            End If
        Next
        locMetaDatos.IgualaCon(Nuevo)
        Close()
    End Sub

#End Region

End Class
