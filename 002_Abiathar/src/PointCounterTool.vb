' Totals the resources found in the current level, shows them in a message box, and then cancels
' itself, so it acts as a one-shot command. StartUse requires a resource-counter config and walks
' every tile. If an infoplane inspector is configured, plane 2 values are looked up in it. Each
' foreground tile's special-effect value is looked up in the resource counter. Matches add to
' per-type totals and to an object count, and optionally to a count of each distinct value and
' type combination, which are then formatted into the message.
Option Strict On
Option Explicit On

Public Class PointCounterTool
    Inherits StandardAbiatharLevelTool

    Public Sub New()
        MyBase.New(False, False, False, False, False)
    End Sub

    Public Overrides ReadOnly Property Icon() As System.Drawing.Image
        Get
            Return My.Resources.ToolPointCount
        End Get
    End Property

    Public Overrides Sub InLevelClick(ByVal X As UShort, ByVal Y As UShort, ByVal RightClick As Boolean, ByVal Response As Interop.IAbiatharState)
        'Do nothing
    End Sub

    Public Overrides ReadOnly Property Name() As String
        Get
            Return "Resource Accountant"
        End Get
    End Property

    Public Overrides ReadOnly Property CanBeDefault() As Boolean
        Get
            Return False
        End Get
    End Property

    Public Overrides ReadOnly Property ShortcutKey() As Interop.ToolShortcutKeys
        Get
            Return New Interop.ToolShortcutKeys(Windows.Forms.Keys.U, True, False, False)
        End Get
    End Property

    Public Overrides ReadOnly Property ShortcutText() As String
        Get
            Return "Ctrl+U"
        End Get
    End Property

    Public Overrides Sub StartUse(ByVal Level As Interop.IAbiatharLevelWrapper, ByVal Response As Interop.IAbiatharState)
        ' Without a resource-counter config nothing can be counted, so the tool warns and cancels.
        If Help.Config(Response).ResourceCounter Is Nothing Then
            MsgBox("Resource Accountant is not configured.", MsgBoxStyle.Exclamation)
            Response.CancelTool(False, True)
        Else
            'Count it up
            Dim bPointObjects As Boolean = (Help.Config(Response).InfoplaneInspector IsNot Nothing)
            Dim bCountInstances As Boolean = Main.GeneralConfig.CountItemInstancesByType
            Dim LevelPoints As New Dictionary(Of String, Decimal)
            Dim NumInstances As New Dictionary(Of String, Integer)
            Dim ResCount As Integer = 0
            ' AddPoint accumulates a value into the per-type total, creating the entry on first
            ' use.
            Dim AddPoint = Sub(ByVal Profile As String, ByVal Value As Decimal)
                               If LevelPoints.ContainsKey(Profile) Then
                                   LevelPoints(Profile) += Value
                               Else
                                   LevelPoints.Add(Profile, Value)
                               End If
                           End Sub
            ' One matching foreground tile counts as one object. Its instance key pairs value and
            ' type, for example "100 Points".
            Dim AddResCounterObject = Sub(ByVal Profile As String, ByVal Value As Decimal)
                                          AddPoint(Profile, Value)
                                          ResCount += 1
                                          If bCountInstances Then
                                              Dim strInstanceClass As String = CStr(Value) & " " & Profile
                                              If NumInstances.ContainsKey(strInstanceClass) Then
                                                  NumInstances(strInstanceClass) += 1
                                              Else
                                                  NumInstances.Add(strInstanceClass, 1)
                                              End If
                                          End If
                                      End Sub
            ' A single infoplane object may carry several resources. Each one adds to its type's
            ' total, but the object counts only once.
            Dim CountObj = Sub(ByVal InfoData As AbiatharFileConfig.LevelInspectorConfig.LevelInspectorConfigEntry)
                               ' Entries without a resource list are skipped entirely and add
                               ' nothing to ResCount.
                               If InfoData Is Nothing OrElse InfoData.Resources Is Nothing Then Return
                               For Each resEntry In InfoData.Resources
                                   AddPoint(resEntry.ResType, resEntry.Value)
                               Next
                               ResCount += 1
                               If bCountInstances Then
                                   ' Sorting by type and then value makes the same mix of
                                   ' resources produce the same key whatever its order, for
                                   ' example "1 Ammo, 500 Points".
                                   Dim strInstanceClass = String.Join(", ", InfoData.Resources.OrderBy(Function(e) e.ResType).ThenBy(Function(e) e.Value).Select(Function(e) CStr(e.Value) & " " & e.ResType))
                                   If NumInstances.ContainsKey(strInstanceClass) Then
                                       NumInstances(strInstanceClass) += 1
                                   Else
                                       NumInstances.Add(strInstanceClass, 1)
                                   End If
                               End If
                           End Sub
            Dim X As Integer, Y As Integer
            Dim T As UShort
            Dim Resource As Byte
            Dim Trace As AbiatharFileConfig.ResCounterConfig.ResCounterConfigEntry
            ' The loops are 1-based, so each index is reduced by 1 when reading the level.
            For Y = 1 To Level.Height
                For X = 1 To Level.Width
                    T = Level.Data(CUShort(X - 1), CUShort(Y - 1), 2)
                    If bPointObjects Then
                        Dim ObjEntry = Help.Config(Response).InfoplaneInspector.GetEntry(T)
                        If ObjEntry IsNot Nothing Then CountObj(ObjEntry)
                    End If
                    T = Level.Data(CUShort(X - 1), CUShort(Y - 1), 1)
                    ' The foreground tile's properties supply a special-effect byte, and that byte
                    ' is the key into the resource-counter config.
                    Resource = Interop.TileinfoHelper.SpecialEffect(Response.TileinfoAccessor.ForegroundTileProp(T))
                    Trace = Help.Config(Response).ResourceCounter.GetEntry(Resource)
                    If Trace IsNot Nothing Then AddResCounterObject(Trace.Data.ResType, Trace.Data.Value)
                Next
            Next
            'Compose the message
            Dim lenResources As Integer = 0
            Dim strResources As String = "The level contains the following resources: " & vbCrLf & vbCrLf
            ' Only types with a positive total are listed. Zero or negative totals are omitted and
            ' not counted in lenResources.
            For Each kv In (From k In LevelPoints Where k.Value > 0)
                strResources &= kv.Key & ": " & CStr(kv.Value) & vbCrLf
                lenResources += 1
            Next
            ' The instance list appears only when the option is on and at least one type is
            ' positive. It is sorted by count and then by key, both descending.
            If bCountInstances And lenResources > 0 Then
                strResources &= vbCrLf & "The level contains the following kinds and counts of items: " & vbCrLf & vbCrLf
                For Each kv In (From k In NumInstances Order By k.Value Descending, k.Key Descending)
                    strResources &= kv.Key & ": " & CStr(kv.Value) & vbCrLf
                Next
            End If
            ' When nothing is positive, the heading is replaced by this line and only the summary
            ' count follows.
            If lenResources = 0 Then strResources = "The level contains no resources." & vbCrLf
            strResources &= vbCrLf & "(" & CStr(lenResources) & " resource types, " & CStr(ResCount) & " resource objects" & ")"
            'Display!
            MsgBox(strResources, MsgBoxStyle.Information)
            ' Cancelling right after the message means the tool never stays selected.
            Response.CancelTool(False, True)
        End If
    End Sub
End Class
