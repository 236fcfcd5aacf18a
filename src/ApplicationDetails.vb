''' <summary>
''' Keeps fourteen private values of an application: eight text values, three integers (sequence,
''' priority and version), a start and an end date, and a LinkRef origin. Each value is reached
''' through a Get function and a Set sub rather than a property. The accessors do no validation or
''' conversion, so a setter stores exactly what it is given, including Nothing for a string, and a
''' getter returns the stored value unchanged. The fields have no initialisers, so until they are
''' set the strings are Nothing, the integers 0 and the dates DateTime.MinValue. No accessor reads
''' another field, so the calls may come in any order.
''' </summary>
Public NotInheritable Class ApplicationDetails
    Private _sequence As Integer
    Private _label As String
    Private _reference As String
    Private _source As String
    Private _destination As String
    Private _remark As String
    Private _comment As String
    Private _tag As String
    Private _priority As Integer
    Private _version As Integer
    Private _note As String
    Private _startDate As DateTime
    Private _endDate As DateTime
    Private _origin As LinkRef

    Public Function GetSequence() As Integer
        Return _sequence
    End Function

    Public Sub SetSequence(ByVal value As Integer)
        _sequence = value
    End Sub

    Public Function GetLabel() As String
        Return _label
    End Function

    Public Sub SetLabel(ByVal value As String)
        _label = value
    End Sub

    Public Function GetReference() As String
        Return _reference
    End Function

    Public Sub SetReference(ByVal value As String)
        _reference = value
    End Sub

    Public Function GetSource() As String
        Return _source
    End Function

    Public Sub SetSource(ByVal value As String)
        _source = value
    End Sub

    Public Function GetDestination() As String
        Return _destination
    End Function

    Public Sub SetDestination(ByVal value As String)
        _destination = value
    End Sub

    Public Function GetRemark() As String
        Return _remark
    End Function

    Public Sub SetRemark(ByVal value As String)
        _remark = value
    End Sub

    Public Function GetComment() As String
        Return _comment
    End Function

    Public Sub SetComment(ByVal value As String)
        _comment = value
    End Sub

    Public Function GetTag() As String
        Return _tag
    End Function

    Public Sub SetTag(ByVal value As String)
        _tag = value
    End Sub

    Public Function GetPriority() As Integer
        Return _priority
    End Function

    Public Sub SetPriority(ByVal value As Integer)
        _priority = value
    End Sub

    Public Function GetVersion() As Integer
        Return _version
    End Function

    Public Sub SetVersion(ByVal value As Integer)
        _version = value
    End Sub

    Public Function GetNote() As String
        Return _note
    End Function

    Public Sub SetNote(ByVal value As String)
        _note = value
    End Sub

    Public Function GetStartDate() As DateTime
        Return _startDate
    End Function

    Public Sub SetStartDate(ByVal value As DateTime)
        _startDate = value
    End Sub

    Public Function GetEndDate() As DateTime
        Return _endDate
    End Function

    Public Sub SetEndDate(ByVal value As DateTime)
        _endDate = value
    End Sub

    Public Function GetOrigin() As LinkRef
        Return _origin
    End Function

    Public Sub SetOrigin(ByVal value As LinkRef)
        _origin = value
    End Sub
End Class
