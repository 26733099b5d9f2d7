Option Explicit On

#Region "Libraries"

Imports System
Imports System.IO
Imports System.Windows.Forms
Imports System.Windows.Forms.FormWindowState

#End Region

Public Class MetaDatosCAPRA

#Region "Public properties in this object"

    'Information of the map 
    Public Title As String
    Public CreationDate As String
    Public Version As String
    Public [Abstract] As String

    ''Information of the person who create the map in this case AME
    Public IndividualName As String
    Public Organization As String
    Public PositionName As String
    Public Phone As String
    Public Fax As String
    Public Address As String
    Public City As String
    Public AdministrativeArea As String
    Public ZipCode As String
    Public Country As String
    Public Email As String

    'Information about constrains of use
    Public KeyWord As String
    Public AccessConstrains As String
    Public UseConstrains As String


    'Information about the language and character set in their data
    Public Language As String
    Public CharacterSet As String


    'Limits of the link file for this maps
    Public NorthBound As Double
    Public SouthBound As Double
    Public WestBound As Double
    Public EastBound As Double


    'Link to other maps
    Public Url As String

#End Region

#Region "Subroutines in this object"

    ''' <summary>
    ''' This method is called when a new instance is created. It initializes the various object member
    ''' variables with meaningful default values (such as empty strings, etc.)
    ''' </summary>
    Public Sub New()
        Dim EmptyString As String = "-"
        Title = "AME file"
        ' The text takes the layout "dd/MM/yyyy hh:mm:ss a.m." that CreationDateToFecha reads,
        ' whatever the current culture.
        Dim Ahora As Date = Now
        CreationDate = Ahora.ToString("dd/MM/yyyy hh:mm:ss ", Globalization.CultureInfo.InvariantCulture) & _
            If(Ahora.Hour < 12, "a.m.", "p.m.")
        Version = "1.0"
        [Abstract] = "AME file created by program "
        IndividualName = " "
        Organization = My.Application.Info.CompanyName
        PositionName = "Put here the position of the author"
        Phone = EmptyString
        Fax = EmptyString
        Address = EmptyString
        City = EmptyString
        AdministrativeArea = EmptyString
        ZipCode = EmptyString
        Country = EmptyString
        Email = EmptyString
        KeyWord = EmptyString
        AccessConstrains = EmptyString
        UseConstrains = EmptyString
        Language = EmptyString
        CharacterSet = EmptyString

        ' North and east start far below south and west, so the box is inverted (north < south)
        ' until real limits are assigned.
        NorthBound = -1.0E+20
        SouthBound = 1.0E+20
        WestBound = 1.0E+20
        EastBound = -1.0E+20

        Url = EmptyString

    End Sub

    ''' <summary>
    '''  Clear the data in this file
    ''' </summary>
    Public Sub Clear()
        Title = ""
        CreationDate = ""
        Version = ""
        [Abstract] = ""
        IndividualName = ""
        Organization = ""
        PositionName = ""
        Phone = ""
        Fax = ""
        Address = ""
        City = ""
        AdministrativeArea = ""
        ZipCode = ""
        Country = ""
        Email = ""
        KeyWord = ""
        AccessConstrains = ""
        UseConstrains = ""
        Language = ""
        CharacterSet = ""

        ' Unlike the constructor, Clear sets the bounds to zero rather than to the inverted
        ' sentinels.
        NorthBound = 0
        SouthBound = 0
        WestBound = 0
        EastBound = 0

        Url = ""
    End Sub


    ''' <summary>
    ''' This method is called with a binary reader to read the metadata from binary.
    ''' </summary>
    ''' <returns>True if could be read without problems from the file</returns>
    Public Function leerBinario(ByVal binReader As BinaryReader) As Boolean
        ' Fields are read in exactly the order escribirBinario writes them. Changing either order
        ' breaks every existing file.
        Try
            Title = binReader.ReadString
            CreationDate = binReader.ReadString
            Version = binReader.ReadString
            [Abstract] = binReader.ReadString

            IndividualName = binReader.ReadString
            Organization = binReader.ReadString
            PositionName = binReader.ReadString
            Phone = binReader.ReadString
            Fax = binReader.ReadString
            Address = binReader.ReadString
            City = binReader.ReadString
            AdministrativeArea = binReader.ReadString
            ZipCode = binReader.ReadString
            Country = binReader.ReadString
            Email = binReader.ReadString

            KeyWord = binReader.ReadString
            AccessConstrains = binReader.ReadString
            UseConstrains = binReader.ReadString

            Language = binReader.ReadString
            CharacterSet = binReader.ReadString

            NorthBound = binReader.ReadDouble
            SouthBound = binReader.ReadDouble
            WestBound = binReader.ReadDouble
            EastBound = binReader.ReadDouble

            Url = binReader.ReadString
        Catch EX As Exception
            ' If a read fails partway through, the fields already read keep their new values and
            ' the rest keep their old ones. Any exception, including reaching the end of the
            ' stream, returns False.
            Return False
        End Try
        Return True
    End Function

    ''' <summary>
    ''' This method is called binary writer to convert the metadata to binary.
    ''' </summary>
    ''' <returns>True if could be write without problems in the file</returns>
    Public Function escribirBinario(ByVal binWriter As BinaryWriter) As Boolean
        Try
            ' Strings are written with a length prefix so ReadString can recover them. A field
            ' that is Nothing throws here and returns False, and anything already written stays in
            ' the stream.
            binWriter.Write(Title)
            binWriter.Write(CreationDate)
            binWriter.Write(Version)
            binWriter.Write([Abstract])

            binWriter.Write(IndividualName)
            binWriter.Write(Organization)
            binWriter.Write(PositionName)
            binWriter.Write(Phone)
            binWriter.Write(Fax)
            binWriter.Write(Address)
            binWriter.Write(City)
            binWriter.Write(AdministrativeArea)
            binWriter.Write(ZipCode)
            binWriter.Write(Country)
            binWriter.Write(Email)

            binWriter.Write(KeyWord)
            binWriter.Write(AccessConstrains)
            binWriter.Write(UseConstrains)

            binWriter.Write(Language)
            binWriter.Write(CharacterSet)

            ' Each bound is written as an 8-byte double, and the Url follows them.
            binWriter.Write(NorthBound)
            binWriter.Write(SouthBound)
            binWriter.Write(WestBound)
            binWriter.Write(EastBound)

            binWriter.Write(Url)

        Catch EX As Exception
            Return False
        End Try
        Return True
    End Function

    ''' <summary>
    ''' This Function is called to display all of the stored metadata.
    ''' It also allows the user to change any of the metadata and 
    ''' stored their new values.
    ''' </summary>
    ''' <param name="AllowEdit">It is a Boolean True if it allows to edit the metadata</param>
    ''' <returns>True if it can manage the metadata OK</returns>
    Public Function Display(ByVal allowEdit As Boolean) As Boolean
        ' The form is disposed on both the success and the failure path.
        Dim Forma As New frmDisplay
        Try
            ' Make sure we can't change anything
            If Not allowEdit Then
                Forma.desHabilitarControles()
            End If

            ' Fill the form controls with the file metadata.
            Forma.mostrarDatosFormulario(Me)

            ' Let the user review and possibly change things
            Forma.ShowDialog()

            ' If we are able to change data, remember that the user apparently did
            If allowEdit Then
                IgualaCon(Forma.locMetaDatos)
            End If

            ' Clean up.
            Forma.Dispose()

        Catch EX As Exception
            Forma.Dispose()
            Return False
        End Try
        Return True
    End Function

    ''' <summary>
    ''' Do this object is equal to other.That means assign the values 
    ''' of all attributes of other to them
    ''' </summary>
    ''' <param name="NewMD">The other object with the metadatas values</param>
    Public Sub IgualaCon(ByVal newMD As MetaDatosCAPRA)
        ' Every field is copied, so a field added to the class must also be added here, in the
        ' constructor, in Clear, and in both binary methods. Passing Nothing throws.
        Title = newMD.Title
        CreationDate = newMD.CreationDate
        Version = newMD.Version
        Abstract = newMD.Abstract

        IndividualName = newMD.IndividualName
        Organization = newMD.Organization
        PositionName = newMD.PositionName
        Phone = newMD.Phone
        Fax = newMD.Fax
        Address = newMD.Address
        City = newMD.City
        AdministrativeArea = newMD.AdministrativeArea
        ZipCode = newMD.ZipCode
        Country = newMD.Country
        Email = newMD.Email

        KeyWord = newMD.KeyWord
        AccessConstrains = newMD.AccessConstrains
        UseConstrains = newMD.UseConstrains

        Language = newMD.Language
        CharacterSet = newMD.CharacterSet

        NorthBound = newMD.NorthBound
        SouthBound = newMD.SouthBound
        WestBound = newMD.WestBound
        EastBound = newMD.EastBound

        Url = newMD.Url
    End Sub

    ''' <summary>
    ''' This convert the String date to date time format
    ''' </summary>
    ''' <returns>The date in format DateTime</returns>
    Public Function CreationDateToFecha() As Date
        ' Parses the fixed layout "dd/MM/yyyy hh:mm:ss a.m." by position, so CreationDate must be
        ' at least 24 characters long. A shorter string, or one with non-digits at those
        ' positions, throws.
        Dim anio, mes, dia, hora, min, seg As Integer
        Dim ampm As String

        dia = CType(CreationDate.Substring(0, 2), Integer)
        mes = CType(CreationDate.Substring(3, 2), Integer)
        anio = CType(CreationDate.Substring(6, 4), Integer)

        hora = CType(CreationDate.Substring(11, 2), Integer)
        min = CType(CreationDate.Substring(14, 2), Integer)
        seg = CType(CreationDate.Substring(17, 2), Integer)
        ' Any suffix other than "a.m." counts as afternoon. For example, "05/03/2020 12:30:00
        ' p.m." gives 12 + 12 = 24, which is set back to 12, and "12:30:00 a.m." gives hour 0.
        ampm = CreationDate.Substring(20, 4)

        If ampm = "a.m." Then
            If hora = 12 Then
                hora = 0
            End If
        Else
            hora = hora + 12
            If hora = 24 Then hora = 12
        End If
        Return New Date(anio, mes, dia, hora, min, seg)
    End Function

#End Region


End Class
