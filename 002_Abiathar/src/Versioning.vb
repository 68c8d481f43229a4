''' <summary>
''' Maps each release of the program to a numeric VersionID and a name, and keeps every release as a
''' row in the Versions table. Lookups search that table by ID or by name. A name with no match
''' yields the "???" row for UnknownNewer instead of failing, and IsKnownVersion tells the two cases
''' apart. The newest release is whatever sits last in Versions, so adding a release means a new
''' enum member plus a new row appended at the end of the array.
''' </summary>
Module Versioning
    ''' <summary>
    ''' One table row: Name is the key matched by GetVersionByName and IsKnownVersion, ID is its
    ''' enum value, and DisplayName is the text for showing, which here always equals Name because
    ''' no row passes one.
    ''' </summary>
    Structure Version
        Dim Name As String
        Dim ID As VersionID
        Dim DisplayName As String
        ''' <summary>
        ''' A Nothing display name is replaced by the version name, so New Version("v2.8",
        ''' VersionID.V2Point8) gets DisplayName "v2.8".
        ''' </summary>
        Sub New(ByVal VName As String, ByVal VID As VersionID, Optional ByVal VDisplayName As String = Nothing)
            Name = VName
            ID = VID
            If VDisplayName Is Nothing Then VDisplayName = VName
            DisplayName = VDisplayName
        End Sub
    End Structure

    ''' <summary>
    ''' Stored as UInt16, with values rising in release order from PreRelease at 0, so comparing two
    ''' IDs numerically tells which release is later.
    ''' </summary>
    Enum VersionID As UInt16
        ''' <summary>
        ''' 65535 is the largest UInt16, so UnknownNewer ranks above every listed release in a
        ''' numeric comparison.
        ''' </summary>
        UnknownNewer = 65535
        PreRelease = 0

        V1 = 1
        V1Point1 = 2
        V1Point1Point1 = 3
        V1Point2 = 4
        V1Point2Point1 = 5
        V1Point2Point2 = 6
        V1Point2Point3 = 7
        V1Point2Point4 = 8
        V1Point3 = 9
        V1Point3Point1 = 10
        V1Point3Point2 = 11
        V1Point4 = 12
        V1Point4Point1 = 13
        V1Point5Beta1 = 14
        V1Point5Beta2 = 15
        V1Point5Beta3 = 16
        V1Point5Beta4 = 17
        V1Point5Beta5 = 18
        V1Point5Beta6 = 19
        V1Point5Beta7 = 20
        V1Point5Beta8 = 21
        V2 = 22
        V2Point0Point1 = 23
        V2Point1Beta1 = 24
        V2Point1 = 25
        V2Point2 = 26
        V2Point2Point1 = 27
        V2Point3 = 28
        V2Point3Point1 = 29
        V2Point3Point2 = 30
        V2Point3Point3 = 31
        V2Point4 = 32
        V2Point4Point1 = 33
        V2Point5 = 34
        V2Point5Point1 = 35
        V2Point5Point2 = 36
        V2Point5Point3 = 37
        V2Point5Point4 = 38
        V2Point5Point5 = 39
        V2Point6 = 40
        V2Point6Point1 = 41
        V2Point7 = 42
        V2Point7Point1 = 43
        V2Point7Point2 = 44
        V2Point7Point3Beta1 = 45
        V2Point7Point3Beta2 = 46
        V2Point7Point3Beta3 = 47
        V2Point8Beta1 = 48
        V2Point8 = 49
        V2Point8Point1 = 50
        V2Point8Point2 = 51
        V2Point8Point3 = 52
        V2Point8Point4 = 53
        V2Point8Point5 = 54
        V2Point8Point6 = 55
        V2Point8Point7 = 56
        V2Point8Point8 = 57
        V2Point9 = 58
        V2Point9Point1 = 59
        V2Point9Point2 = 60
        V2Point10 = 61
        V2Point11Beta1 = 62
        V2Point11Beta2 = 63
        V2Point11Beta3 = 64
        V2Point11 = 65
        V2Point11Point1 = 66
        V2Point11Point2Beta1 = 67
        V2Point11Point2 = 68
        V2Point11Point3Beta1 = 69
        V2Point11Point3Beta2 = 70
        V2Point11Point3 = 71
        ''' <summary>
        ''' Newest member; the next release takes 73 and needs a matching row appended to Versions.
        ''' </summary>
        V2Point11Point4Beta1 = 72
    End Enum

    ''' <summary>
    ''' First throws InvalidOperationException when no row has the ID, for example for a UInt16
    ''' value cast to VersionID that names no member; every member defined now has exactly one row.
    ''' </summary>
    Public Function GetVersionByID(ID As VersionID) As Version
        Return Versions.First(Function(v) v.ID = ID)
    End Function

    ''' <summary>
    ''' Linear scan in table order that returns the first row whose Name equals the argument; a name
    ''' missing from the table, say "v9.0", falls through to the UnknownNewer row named "???".
    ''' </summary>
    Public Function GetVersionByName(Name As String) As Version
        For Each v In Versions
            If v.Name = Name Then Return v
        Next
        Return GetVersionByID(VersionID.UnknownNewer)
    End Function

    ''' <summary>
    ''' Needed because GetVersionByName never reports a miss; "???" is itself a row name, so it
    ''' counts as known.
    ''' </summary>
    Public Function IsKnownVersion(Name As String) As Boolean
        Return Versions.Any(Function(v) v.Name = Name)
    End Function

    ''' <summary>
    ''' Order matters: CurrentVersion reads the last element, which is why the UnknownNewer row sits
    ''' near the top rather than at the end.
    ''' </summary>
    Public Versions As Version() = New Version() _
        {New Version("Pre-Release", VersionID.PreRelease), _
        New Version("???", VersionID.UnknownNewer), _
        New Version("v1.0", VersionID.V1), _
        New Version("v1.1", VersionID.V1Point1), _
        New Version("v1.1.1", VersionID.V1Point1Point1), _
        New Version("v1.2", VersionID.V1Point2), _
        New Version("v1.2.1", VersionID.V1Point2Point1), _
        New Version("v1.2.2", VersionID.V1Point2Point2), _
        New Version("v1.2.3", VersionID.V1Point2Point3), _
        New Version("v1.2.4", VersionID.V1Point2Point4), _
        New Version("v1.3", VersionID.V1Point3), _
        New Version("v1.3.1", VersionID.V1Point3Point1), _
        New Version("v1.3.2", VersionID.V1Point3Point2), _
        New Version("v1.4", VersionID.V1Point4), _
        New Version("v1.4.1", VersionID.V1Point4Point1), _
        New Version("v1.5", VersionID.V1Point5Beta1), _
        New Version("v1.5b2", VersionID.V1Point5Beta2), _
        New Version("v1.5b3", VersionID.V1Point5Beta3), _
        New Version("v1.5b4", VersionID.V1Point5Beta4), _
        New Version("v1.5b5", VersionID.V1Point5Beta5), _
        New Version("v1.5b6", VersionID.V1Point5Beta6), _
        New Version("v1.5b7", VersionID.V1Point5Beta7), _
        New Version("v1.5b8", VersionID.V1Point5Beta8), _
        New Version("v2.0", VersionID.V2), _
        New Version("v2.0.1", VersionID.V2Point0Point1), _
        New Version("v2.1b1", VersionID.V2Point1Beta1), _
        New Version("v2.1", VersionID.V2Point1), _
        New Version("v2.2", VersionID.V2Point2), _
        New Version("v2.2.1", VersionID.V2Point2Point1), _
        New Version("v2.3", VersionID.V2Point3), _
        New Version("v2.3.1", VersionID.V2Point3Point1), _
        New Version("v2.3.2", VersionID.V2Point3Point2), _
        New Version("v2.3.3", VersionID.V2Point3Point3), _
        New Version("v2.4", VersionID.V2Point4), _
        New Version("v2.4.1", VersionID.V2Point4Point1), _
        New Version("v2.5", VersionID.V2Point5), _
        New Version("v2.5.1", VersionID.V2Point5Point1), _
        New Version("v2.5.2", VersionID.V2Point5Point2), _
        New Version("v2.5.3", VersionID.V2Point5Point3), _
        New Version("v2.5.4", VersionID.V2Point5Point4), _
        New Version("v2.5.5", VersionID.V2Point5Point5), _
        New Version("v2.6", VersionID.V2Point6), _
        New Version("v2.6.1", VersionID.V2Point6Point1), _
        New Version("v2.7", VersionID.V2Point7), _
        New Version("v2.7.1", VersionID.V2Point7Point1), _
        New Version("v2.7.2", VersionID.V2Point7Point2), _
        New Version("v2.7.3 Beta 1", VersionID.V2Point7Point3Beta1), _
        New Version("v2.7.3 Beta 2", VersionID.V2Point7Point3Beta2), _
        New Version("v2.7.3 Beta 3", VersionID.V2Point7Point3Beta3), _
        New Version("v2.8 Beta 1", VersionID.V2Point8Beta1), _
        New Version("v2.8", VersionID.V2Point8), _
        New Version("v2.8.1", VersionID.V2Point8Point1), _
        New Version("v2.8.2", VersionID.V2Point8Point2), _
        New Version("v2.8.3", VersionID.V2Point8Point3), _
        New Version("v2.8.4", VersionID.V2Point8Point4), _
        New Version("v2.8.5", VersionID.V2Point8Point5), _
        New Version("v2.8.6", VersionID.V2Point8Point6), _
        New Version("v2.8.7", VersionID.V2Point8Point7), _
        New Version("v2.8.8", VersionID.V2Point8Point8), _
        New Version("v2.9", VersionID.V2Point9), _
        New Version("v2.9.1", VersionID.V2Point9Point1), _
        New Version("v2.9.2", VersionID.V2Point9Point2), _
        New Version("v2.10", VersionID.V2Point10), _
        New Version("v2.11 Snapshot 1", VersionID.V2Point11Beta1), _
        New Version("v2.11 Snapshot 2", VersionID.V2Point11Beta2), _
        New Version("v2.11 Snapshot 3", VersionID.V2Point11Beta3), _
        New Version("v2.11", VersionID.V2Point11), _
        New Version("v2.11.1", VersionID.V2Point11Point1), _
        New Version("v2.11.2 Beta 1", VersionID.V2Point11Point2Beta1), _
        New Version("v2.11.2", VersionID.V2Point11Point2), _
        New Version("v2.11.3 Beta 1", VersionID.V2Point11Point3Beta1), _
        New Version("v2.11.3 Beta 2", VersionID.V2Point11Point3Beta2), _
        New Version("v2.11.3", VersionID.V2Point11Point3), _
        New Version("v2.11.4 Beta 1", VersionID.V2Point11Point4Beta1)}

    ''' <summary>
    ''' The last row of Versions, here V2Point11Point4Beta1 named "v2.11.4 Beta 1".
    ''' </summary>
    ReadOnly Property CurrentVersion As Version
        Get
            Return Versions.Last
        End Get
    End Property

    ReadOnly Property CurrentVersionName As String
        Get
            ' Returns Name rather than DisplayName; the two are identical for every current row.
            Return CurrentVersion.Name
        End Get
    End Property
End Module
