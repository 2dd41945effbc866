' Stand-in for the host's data server, a separate program that cannot be had here. It keeps the
' values the converters set and saves them as a plain text case; it computes and converts nothing.
Imports System.Collections.Generic
Imports System.IO

Namespace ATVDataServer

    Public Class ATVService
        Private m_App As ATVApp
        Public Property StartUpMode As Integer

        Public ReadOnly Property VersionPub As String
            Get
                Return "stand-in"
            End Get
        End Property

        Public Function LoadNewApp(programName As String, a As Integer, b As Integer) As ATVApp
            m_App = New ATVApp(programName)
            Return m_App
        End Function

        ''' <summary>Writes the program name, then one line per scalar and array cell that holds a value.</summary>
        Public Sub SaveApp(fileName As String, Optional mode As Integer = 0)
            Dim lines As New List(Of String) From {m_App.ProgramName}
            For Each name As String In m_App.Scalars.Names
                lines.AddRange(CType(m_App.Scalars.Item(name), ATVCells).Lines(name))
            Next
            For Each name As String In m_App.Arrays.Names
                lines.AddRange(CType(m_App.Arrays.Item(name), ATVCells).Lines(name))
            Next
            File.WriteAllLines(fileName, lines)
        End Sub
    End Class

    Public Class ATVApp
        Public ReadOnly ProgramName As String
        Public ReadOnly Scalars As New ATVItems(Of ATVScalar)
        Public ReadOnly Arrays As New ATVItems(Of ATVArray)

        Public Sub New(programName As String)
            Me.ProgramName = programName
        End Sub
    End Class

    ''' <summary>Items by id, made on first use; ids compare case-insensitively.</summary>
    Public Class ATVItems(Of T As {ATVCells, New})
        Private ReadOnly m_Items As New Dictionary(Of String, T)(StringComparer.OrdinalIgnoreCase)
        Public ReadOnly Names As New List(Of String)

        Default Public ReadOnly Property Item(id As String) As Object
            Get
                If Not m_Items.ContainsKey(id) Then
                    m_Items(id) = New T()
                    Names.Add(id)
                End If
                Return m_Items(id)
            End Get
        End Property
    End Class

    ''' <summary>Cells by index, each with its value, unit and source; a cell set to "" is cleared.</summary>
    Public Class ATVCells
        Private ReadOnly m_Value As New SortedDictionary(Of Integer, String)
        Private ReadOnly m_Unit As New Dictionary(Of Integer, String)
        Private ReadOnly m_Source As New Dictionary(Of Integer, Object)

        Protected Function GetCell(index As Integer) As String
            Return If(m_Value.ContainsKey(index), m_Value(index), "")
        End Function

        Protected Sub SetCell(index As Integer, value As Object, Optional unit As String = "")
            Dim text As String = CStr(value)
            If text = "" Then
                m_Value.Remove(index)
            Else
                m_Value(index) = text
                m_Unit(index) = unit
            End If
        End Sub

        Protected Function GetSource(index As Integer) As Object
            Return If(m_Source.ContainsKey(index), m_Source(index), 0)
        End Function

        Protected Sub SetSource(index As Integer, value As Object)
            m_Source(index) = value
        End Sub

        Friend Function Lines(name As String) As List(Of String)
            Dim result As New List(Of String)
            For Each cell As KeyValuePair(Of Integer, String) In m_Value
                Dim id As String = If(TypeOf Me Is ATVArray, name & "(" & cell.Key & ")", name)
                Dim unit As String = If(m_Unit(cell.Key) = "", "", " " & m_Unit(cell.Key))
                result.Add(id & " = " & cell.Value & unit & " source " & CStr(GetSource(cell.Key)))
            Next
            Return result
        End Function
    End Class

    Public Class ATVScalar
        Inherits ATVCells

        Public Property Value(Optional unit As String = "") As Object
            Get
                Return GetCell(0)
            End Get
            Set(value As Object)
                SetCell(0, value, unit)
            End Set
        End Property

        Public Property ValuePureSI As Object
            Get
                Return GetCell(0)
            End Get
            Set(value As Object)
                SetCell(0, value)
            End Set
        End Property

        Public Property Source As Object
            Get
                Return GetSource(0)
            End Get
            Set(value As Object)
                SetSource(0, value)
            End Set
        End Property
    End Class

    ''' <summary>
    ''' Source(index, curve) addresses the same cell as Source(index); it is an overload, not an
    ''' Optional parameter, so that late-bound set_Source(i, v) binds.
    ''' </summary>
    Public Class ATVArray
        Inherits ATVCells

        Public Property szValuesPureSI(index As Integer) As String
            Get
                Return GetCell(index)
            End Get
            Set(value As String)
                SetCell(index, value)
            End Set
        End Property

        Public Property Source(index As Integer) As Object
            Get
                Return GetSource(index)
            End Get
            Set(value As Object)
                SetSource(index, value)
            End Set
        End Property

        Public Property Source(index As Integer, curve As Integer) As Object
            Get
                Return GetSource(index)
            End Get
            Set(value As Object)
                SetSource(index, value)
            End Set
        End Property

        Public Property ValuesPureSI(index As Integer) As Object
            Get
                Return GetCell(index)
            End Get
            Set(value As Object)
                SetCell(index, value)
            End Set
        End Property

        Public Property Values(index As Integer, Optional unit As String = "") As Object
            Get
                Return GetCell(index)
            End Get
            Set(value As Object)
                SetCell(index, value, unit)
            End Set
        End Property

        Public Property szValues(index As Integer) As Object
            Get
                Return GetCell(index)
            End Get
            Set(value As Object)
                SetCell(index, value)
            End Set
        End Property
    End Class

End Namespace
