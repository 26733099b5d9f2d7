''' <summary>
''' Checks MetaDatosCAPRA without the dialog: defaults and Clear, a binary round trip through a
''' MemoryStream, False results on a cut stream or a Nothing field, IgualaCon and
''' CreationDateToFecha. Lleno and IgualEnTodo walk the public fields by reflection, so both follow
''' whatever fields the class declares.
''' </summary>
Public Class MetaDatosCAPRATests

    ' A record whose every field holds a value of its own
    Private Shared Function Lleno() As MetaDatosCAPRA
        Dim MD As New MetaDatosCAPRA
        ' Numero starts at 0.25 and rises by one per field, giving 1.25, 2.25 and so on; strings
        ' get the field name and a non-ASCII letter.
        Dim Numero As Double = 0.25
        For Each Campo In GetType(MetaDatosCAPRA).GetFields()
            Numero += 1
            If Campo.FieldType Is GetType(Double) Then
                Campo.SetValue(MD, Numero)
            Else
                Campo.SetValue(MD, Campo.Name & " ñ")
            End If
        Next
        Return MD
    End Function

    Private Shared Sub IgualEnTodo(ByVal esperado As MetaDatosCAPRA, ByVal actual As MetaDatosCAPRA)
        For Each Campo In GetType(MetaDatosCAPRA).GetFields()
            Assert.Equal(Campo.GetValue(esperado), Campo.GetValue(actual))
        Next
    End Sub

    <Fact>
    Public Sub NewHoldsDefaultsAndClearEmptiesEveryField()
        Dim MD As New MetaDatosCAPRA
        Assert.Equal("AME file", MD.Title)
        Assert.Equal("1.0", MD.Version)
        For Each Nombre In {"Phone", "Fax", "Address", "City", "AdministrativeArea", "ZipCode", "Country",
                            "Email", "KeyWord", "AccessConstrains", "UseConstrains", "Language", "CharacterSet", "Url"}
            Assert.Equal("-", GetType(MetaDatosCAPRA).GetField(Nombre).GetValue(MD))
        Next
        Assert.Equal(-1.0E+20, MD.NorthBound)
        Assert.Equal(1.0E+20, MD.SouthBound)
        Assert.Equal(1.0E+20, MD.WestBound)
        Assert.Equal(-1.0E+20, MD.EastBound)

        MD.Clear()
        For Each Campo In GetType(MetaDatosCAPRA).GetFields()
            ' CObj makes both branches Object, so Doubles are compared with a boxed 0.0 and
            ' strings with an empty string.
            Assert.Equal(If(Campo.FieldType Is GetType(Double), CObj(0.0), ""), Campo.GetValue(MD))
        Next
    End Sub

    <Fact>
    Public Sub WriteThenReadGivesBackEveryField()
        Dim Flujo As New MemoryStream
        Assert.True(Lleno().escribirBinario(New BinaryWriter(Flujo)))
        Flujo.Position = 0
        Dim Leido As New MetaDatosCAPRA
        Assert.True(Leido.leerBinario(New BinaryReader(Flujo)))
        ' Lleno fills the same values on every call, so a fresh one serves as the expected record.
        IgualEnTodo(Lleno(), Leido)
    End Sub

    <Fact>
    Public Sub ReadOfACutStreamAndWriteOfANothingFieldReturnFalse()
        Dim Flujo As New MemoryStream
        Lleno().escribirBinario(New BinaryWriter(Flujo))
        ' Dropping the last byte makes the read run out of data, which must give False, not an
        ' exception.
        Dim Cortado As New MemoryStream(Flujo.ToArray(), 0, CInt(Flujo.Length) - 1)
        Assert.False(New MetaDatosCAPRA().leerBinario(New BinaryReader(Cortado)))

        Dim MD As New MetaDatosCAPRA With {.Url = Nothing}
        Assert.False(MD.escribirBinario(New BinaryWriter(New MemoryStream)))
    End Sub

    <Fact>
    Public Sub IgualaConCopiesEveryField()
        Dim MD As New MetaDatosCAPRA
        MD.IgualaCon(Lleno())
        IgualEnTodo(Lleno(), MD)
    End Sub

    <Theory>
    <InlineData("05/03/2020 03:30:15 p.m.", 15)>
    <InlineData("05/03/2020 12:30:15 a.m.", 0)>
    <InlineData("05/03/2020 12:30:15 p.m.", 12)>
    Public Sub CreationDateToFechaReadsTheTwelveHourText(ByVal texto As String, ByVal hora As Integer)
        ' Day/month/year with a twelve-hour clock: 03:30 p.m. is hour 15, 12:30 a.m. is hour 0 and
        ' 12:30 p.m. is hour 12.
        Dim MD As New MetaDatosCAPRA With {.CreationDate = texto}
        Assert.Equal(New Date(2020, 3, 5, hora, 30, 15), MD.CreationDateToFecha())
    End Sub

    <Fact>
    Public Sub CreationDateToFechaReadsANewRecordMadeUnderAnotherCulture()
        Dim Cultura = Threading.Thread.CurrentThread.CurrentCulture
        ' A new record's CreationDate must still parse under de-DE and fall within the last
        ' minute; Finally restores the culture for later tests.
        Threading.Thread.CurrentThread.CurrentCulture = New Globalization.CultureInfo("de-DE")
        Try
            Assert.InRange(New MetaDatosCAPRA().CreationDateToFecha(), Now.AddMinutes(-1), Now)
        Finally
            Threading.Thread.CurrentThread.CurrentCulture = Cultura
        End Try
    End Sub

    <Fact>
    Public Sub CreationDateToFechaThrowsOnATextShorterThan24Characters()
        ' Without the final dot the text has 23 characters.
        Dim MD As New MetaDatosCAPRA With {.CreationDate = "05/03/2020 03:30:15 p.m"}
        Assert.ThrowsAny(Of Exception)(Sub() MD.CreationDateToFecha())
    End Sub

End Class
