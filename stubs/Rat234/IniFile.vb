' Stand-in for the author's INI library (Rat234.IniFile), which no registry serves. It keeps only
' the members the program calls and hands the parsing and writing on to ini-parser-netstandard.
Imports System.IO
Imports IniParser
Imports IniParser.Model

Namespace Global.Rat234
    ''' <summary>
    ''' An INI file: keys before any section, and groups (sections) in the order they appear.
    ''' </summary>
    Public Class IniFile
        Private data As IniData

        ''' <summary>
        ''' An empty file, for a record that does not exist yet.
        ''' </summary>
        Public Sub New()
            data = New IniData()
        End Sub

        ''' <summary>
        ''' Reads through a stream, so that MONO_IOMAP maps a path written with backslashes.
        ''' </summary>
        Public Shared Function FromFile(ByVal path As String) As IniFile
            Dim file As New IniFile
            Using reader As New StreamReader(path)
                file.data = New StreamIniDataParser().ReadData(reader)
            End Using
            Return file
        End Function

        Public Function GetValueOrDefault(ByVal key As String, ByVal defaultValue As String) As String
            Return IniGroup.ValueOrDefault(data.Global, key, defaultValue)
        End Function

        Public Function ValueExists(ByVal key As String) As Boolean
            Return data.Global.ContainsKey(key)
        End Function

        Public Function GetValue(ByVal key As String) As IniValue
            If Not ValueExists(key) Then Return Nothing
            Return New IniValue(data.Global.GetKeyData(key))
        End Function

        Public Sub AddValue(ByVal key As String, ByVal value As String)
            data.Global.AddKey(key, value)
        End Sub

        ''' <summary>
        ''' A missing group gives an empty one, whose lookups return their defaults.
        ''' </summary>
        Public Function GetGroup(ByVal name As String) As IniGroup
            If data.Sections.ContainsSection(name) Then Return New IniGroup(name, data.Sections(name))
            Return New IniGroup(name, New KeyDataCollection())
        End Function

        Public ReadOnly Property Groups() As List(Of IniGroup)
            Get
                Dim list As New List(Of IniGroup)
                For Each section As SectionData In data.Sections
                    list.Add(New IniGroup(section.SectionName, section.Keys))
                Next
                Return list
            End Get
        End Property

        Public Sub Save(ByVal path As String)
            Using writer As New StreamWriter(path)
                Call New StreamIniDataParser().WriteData(writer, data)
            End Using
        End Sub
    End Class

    Public Class IniGroup
        Private keys As KeyDataCollection
        Public ReadOnly Name As String

        Public Sub New(ByVal name As String, ByVal keys As KeyDataCollection)
            Me.Name = name
            Me.keys = keys
        End Sub

        Friend Shared Function ValueOrDefault(ByVal keys As KeyDataCollection, ByVal key As String, ByVal defaultValue As String) As String
            If keys.ContainsKey(key) Then Return keys(key)
            Return defaultValue
        End Function

        Public Function GetValueOrDefault(ByVal key As String, ByVal defaultValue As String) As String
            Return ValueOrDefault(keys, key, defaultValue)
        End Function

        Public Function GetValue(ByVal key As String) As IniValue
            If Not keys.ContainsKey(key) Then Return Nothing
            Return New IniValue(keys.GetKeyData(key))
        End Function
    End Class

    ''' <summary>
    ''' One key's value; setting Value changes it in the file it came from.
    ''' </summary>
    Public Class IniValue
        Private key As KeyData

        Public Sub New(ByVal key As KeyData)
            Me.key = key
        End Sub

        Public Property Value() As String
            Get
                Return key.Value
            End Get
            Set(ByVal value As String)
                key.Value = value
            End Set
        End Property
    End Class
End Namespace
