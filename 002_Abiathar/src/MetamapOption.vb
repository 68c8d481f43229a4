''' <summary>
''' KeenMapEx's original map loading option set
''' </summary>
Public Structure MetamapOption
    Public LoadTileinfo As Boolean
    Public WithMaphead As Boolean
    Public Editable As Boolean
    Public FromMemory As Boolean
    Public NeedsFile As Boolean
    Public TechName As Char
    Public Title As String
    ''' <summary>
    ''' Instantiates options for map loading for a specific game
    ''' </summary>
    ''' <param name="Use">Whether tileinfo is used</param>
    ''' <param name="Combine">Whether maphead is used</param>
    ''' <param name="Edit">Whether the game level can be freely changed</param>
    ''' <param name="Dump">Whether the entirety of the mapset can be freely changed</param>
    ''' <param name="Name">The game's description</param>
    ''' <param name="SaveChar">Identifier for the game's savefile</param>
    Sub New(Use As Boolean, Combine As Boolean, Edit As Boolean, Dump As Boolean, File As Boolean, Name As String, SaveChar As Char)
        LoadTileinfo = Use
        WithMaphead = Combine
        Editable = Edit
        FromMemory = Dump
        NeedsFile = File
        Title = Name
        TechName = SaveChar
    End Sub
    Public Overrides Function ToString() As String
        Return Title
    End Function
    ''' <summary>
    ''' Equality compares only Title, so options with the same title but different flags count as
    ''' equal. GetHashCode and both operators follow the same rule.
    ''' </summary>
    Overrides Function Equals(obj As Object) As Boolean
        If TypeOf obj Is MetamapOption Then
            Dim TypeName As MetamapOption = obj
            Return (TypeName.Title = Title)
        Else
            Return False
        End If
    End Function
    Overrides Function GetHashCode() As Integer
        ' Title must be set before hashing. A default instance has a Nothing Title and throws
        ' here.
        Return Title.GetHashCode
    End Function
    Public Shared Operator =(A As MetamapOption, B As MetamapOption)
        Return A.Equals(B)
    End Operator
    Public Shared Operator <>(A As MetamapOption, B As MetamapOption)
        Return Not A.Equals(B)
    End Operator
End Structure
