' Resolves tabs, groups and sources for a FlashConfig whose parameters carry packed 16-bit
' tab/group words. Each word holds a tab number in its high part and a group number in its low
' part. Header version 7 and later split the word 8/8; earlier versions split it 4/12, and every
' member method that packs or unpacks a word checks m_Hdr.HeaderVersion in the same way. Source
' lookups search CAN inputs first, then sources, then (where included) variables, so the first
' collection with a match wins. GetMatchingParametersforTab collects a tab's parameters, and
' GetUniqueGroupsFromParamaters turns that collection into the tab's group names in sorted order.
Imports ZalviRio
Imports System.Runtime.InteropServices

Partial Public Class FlashConfig

    ''' <summary>
    ''' Linear search by exact, case-sensitive name; the first tab with that name supplies the ID.
    ''' </summary>
    Public Function GetTabIDFromName(ByVal Name As String) As UInt16
        For I As Integer = 0 To m_TabsCol.Count - 1
            If m_TabsCol.Item(I).Name = Name Then
                Return m_TabsCol.Item(I).ID
            End If
        Next
        ' Returns 0 when no tab has the name, so callers cannot tell "not found" apart from a tab
        ' whose ID is 0.
        Return 0
    End Function

    ' returns the Tab ID that normally will never be used
    Public Function GetLiveValuesTabID() As UInt16
        ' &HFF is the largest tab number that fits the 8-bit tab part of the newer layout, and &HF
        ' is the largest in the 4-bit part of the older one. GetTabNameFromID tests against the
        ' same two values.
        If m_Hdr.HeaderVersion >= 7 Then Return &HFF
        Return &HF
    End Function

    ''' <summary>
    ''' ID is a packed tab/group word, not a bare tab number. Name is written only when a defined
    ''' tab matches, and LiveValuesTab is only ever set to True, never cleared, so callers must
    ''' initialise both before the call.
    ''' </summary>
    Public Function GetTabNameFromID(ByVal ID As UInt16, ByRef Name As String, ByRef LiveValuesTab As Boolean) As Boolean
        Dim ShiftBy As Integer
        Dim Bitmask As Integer
        If m_Hdr.HeaderVersion >= 7 Then
            ShiftBy = 8
            Bitmask = &HFF00
        Else
            ShiftBy = 12
            Bitmask = &HF000
        End If
        ' Keeps only the tab part. Example, version 7: ID &H0305 gives (&H0305 And &HFF00) >> 8 =
        ' 3. Before version 7, &H3005 gives (&H3005 And &HF000) >> 12 = 3.
        Dim TabID As Integer = (ID And Bitmask) >> ShiftBy
        ' Defined tabs are checked before the live-values number, so a tab that is actually
        ' defined with the live-values ID returns its name instead of setting the flag.
        For I As Integer = 0 To m_TabsCol.Count - 1
            If m_TabsCol.Item(I).ID = TabID Then
                Name = m_TabsCol.Item(I).Name
                Return True
            End If
        Next

        ' If no defined tab matches, the live-values tab number still counts as a success, but
        ' Name is left unchanged.
        If m_Hdr.HeaderVersion >= 7 Then
            If TabID = &HFF Then
                LiveValuesTab = True
                Return True
            End If
        Else
            If TabID = &HF Then
                LiveValuesTab = True
                Return True
            End If
        End If

        Return False
    End Function

    ''' <summary>
    ''' Inverse of the decoding in GetTabNameFromID: shifts the tab number into the high part and
    ''' ORs in the group number.
    ''' </summary>
    Public Function GetTabGroupFromIDs(ByVal TabID As UInt16, ByVal GroupID As UInt16) As UInt16
        Dim Shift As Integer = 12
        If m_Hdr.HeaderVersion >= 7 Then
            Shift = 8
        End If
        ' Masking the shift with &HF leaves both 8 and 12 unchanged. Example: TabID 3 and GroupID
        ' 5 give &H0305 from version 7 on, and &H3005 before it.
        Return (TabID << (Shift And &HF)) Or GroupID
    End Function

    ''' <summary>
    ''' Shared, so it cannot read the header. It always takes the tab number from the high byte (the
    ''' version 7 layout) and treats TabID as a bit set.
    ''' </summary>
    Public Shared Function MatchTabIDWithTabs(ByVal TabID As Integer, ByVal TabGroups As UInt16()) As Boolean
        For I As Integer = 0 To TabGroups.Length - 1
            ' Zero entries are skipped here rather than ending the scan, so later entries are
            ' still tested.
            If TabGroups(I) = 0 Then Continue For
            ' Matches when every bit of TabID is also set in the entry's high byte. Example: TabID
            ' 2 against &H0305 gives high byte 3, and 2 And 3 = 2, so it matches. A TabID of 0
            ' matches any non-zero entry.
            If (TabID And ((TabGroups(I) And &HFF00) >> 8)) = TabID Then Return True
        Next
        Return False
    End Function

    Public Function GetSources() As List(Of Source)
        ' Returns the internal list itself, so changes the caller makes to it also change this
        ' configuration.
        Return m_Sources
    End Function

    Public Function GetGroupNameFromID(ByVal ID As UInt16, ByRef Name As String) As Boolean
        For I As Integer = 0 To m_Groups.Count - 1
            ' The group part is the low 12 bits before version 7 and the low 8 bits from version 7
            ' on. Example: &H0305 under version 7 looks up group 5.
            Dim Bitmask As Integer = &HFFF
            If m_Hdr.HeaderVersion >= 7 Then
                Bitmask = &HFF
            End If
            If m_Groups.Item(I).ID = (ID And Bitmask) Then
                Name = (m_Groups.Item(I).Name)
                Return True
            End If
        Next
        Return False
    End Function

    ''' <summary>
    ''' Returns the stored group ID as it is. The result is not packed with a tab; use
    ''' GetTabGroupFromIDs for that.
    ''' </summary>
    Public Function GetGroupIDFromName(ByVal name As String, ByRef ID As UInt16) As Boolean
        For I As Integer = 0 To m_Groups.Count - 1
            If m_Groups.Item(I).Name = name Then
                ID = (m_Groups.Item(I).ID)
                Return True
            End If
        Next
        Return False
    End Function

    ''' <summary>
    ''' Returns the first group with that name, or Nothing. GetUniqueGroupsFromParamaters uses it to
    ''' turn a resolved name back into its Group object.
    ''' </summary>
    Private Function GetGroupFromName(ByVal Name As String) As Group
        For Each Grp As Group In m_Groups
            If Grp.Name = Name Then
                Return Grp
            End If
        Next
        Return Nothing
    End Function

    ''' <summary>
    ''' Builds a Visual Basic Collection, which is 1-based. All CAN input names come first, followed
    ''' by the names of sources that have an address.
    ''' </summary>
    Public Function GetSourcesCollection() As Collection

        Dim NewCol As Collection

        Try
            NewCol = New Collection()

            For I As Integer = 0 To m_CANInputs.Count - 1
                NewCol.Add(m_CANInputs.Item(I).Name)
            Next

            For Each Src As Source In m_Sources
                ' A source whose VarAddr is 0 is left out of the list.
                If Src.VarAddr = 0 Then Continue For
                NewCol.Add(Src.Name)
            Next

            Return NewCol

        Catch ex As Exception
            ' On any failure the exception is logged and Nothing is returned, so callers must
            ' handle a missing collection.
            DebugLog.Instance.LogException(System.Reflection.Assembly.GetExecutingAssembly().ManifestModule.ScopeName, ex)
            Return Nothing
        End Try

    End Function

    ''' <summary>
    ''' Reverse lookup by memory address. Order is CAN input data address, then source address, then
    ''' variable address, and the first equal address decides the name.
    ''' </summary>
    Public Function GetSourceNameFromAddress(ByVal Address As UInt32) As String
        Try

            For Each CANIn As CANInput In m_CANInputs
                If CANIn.m_CANInput.DataAddr = Address Then Return CANIn.Name
            Next

            For Each Src As Source In m_Sources
                If Src.VarAddr = Address Then Return Src.Name
            Next

            For Each Var As Variable In m_Vars
                If Var.VarAddr = Address Then Return Var.Name
            Next

            ' An empty string means no item has that address; the same value is returned after a
            ' logged exception.
            Return ""

        Catch ex As Exception
            DebugLog.Instance.LogException(System.Reflection.Assembly.GetExecutingAssembly().ManifestModule.ScopeName, ex)
            Return ""
        End Try

    End Function

    ''' <summary>
    ''' CAN inputs always report "bits". ExcludeSource skips the source list, which lets a variable
    ''' with the same name as a source supply its unit instead.
    ''' </summary>
    Public Function GetSourceUnit(ByVal SrcName As String, Optional ByVal ExcludeSource As Boolean = False) As String
        Try
            For Each CANIn As CANInput In m_CANInputs
                If CANIn.Name = SrcName Then Return "bits"
            Next

            If Not ExcludeSource Then
                For Each Src As Source In m_Sources
                    If Src.Name = SrcName Then Return Src.Units
                Next
            End If

            For Each var As Variable In m_Vars
                If var.Name = SrcName Then
                    ' A non-zero InputLink is a 1-based link into m_Inputs, with 0 meaning "not
                    ' linked". A linked variable reports its input's unit. Example: InputLink 3
                    ' reads m_Inputs.Item(2).
                    If var.m_Variable.VaribleInfo.InputLink <> 0 Then
                        Return m_Inputs.Item(var.m_Variable.VaribleInfo.InputLink - 1).Units
                    End If
                    Return var.Units
                End If
            Next
            ' Unknown names and logged failures both produce an empty unit.
            Return ""
        Catch ex As Exception
            DebugLog.Instance.LogException(System.Reflection.Assembly.GetExecutingAssembly().ManifestModule.ScopeName, ex)
            Return ""
        End Try
    End Function

    ''' <summary>
    ''' Uses the same search order and ExcludeSource rule as GetSourceUnit. CAN inputs are unscaled,
    ''' with gain 1.0.
    ''' </summary>
    Public Function GetSourceGain(ByVal SrcName As String, Optional ByVal ExcludeSource As Boolean = False) As Single
        Try
            For Each CANIn As CANInput In m_CANInputs
                If CANIn.Name = SrcName Then Return 1.0
            Next

            If Not ExcludeSource Then
                For Each Src As Source In m_Sources
                    If Src.Name = SrcName Then Return Src.m_Source.Gain
                Next
            End If

            For Each var As Variable In m_Vars
                If var.Name = SrcName Then Return var.MagicGain
            Next
            ' A gain of 1.0 is the fallback for unknown names and for failures, so a caller that
            ' scales by the result leaves the value unchanged.
            Return 1.0
        Catch ex As Exception
            DebugLog.Instance.LogException(System.Reflection.Assembly.GetExecutingAssembly().ManifestModule.ScopeName, ex)
            Return 1.0
        End Try
    End Function

    ''' <summary>
    ''' Only CAN inputs and sources are searched; variables are not, unlike
    ''' GetSourceNameFromAddress. The first match by name supplies the address.
    ''' </summary>
    Public Function GetSourceAddressFromName(ByVal Name As String) As UInt32
        Try
            For Each CANIn As CANInput In m_CANInputs
                If CANIn.Name = Name Then
                    Return CANIn.m_CANInput.DataAddr
                End If
            Next

            For Each Src As Source In m_Sources
                If Src.Name = Name Then
                    Return Src.m_Source.VarAdd
                End If
            Next

            ' This throw is also caught by the Catch below, so a name that is not found is logged
            ' and then reported to the caller as a new exception with the same message.
            Throw New Exception("Impossible Source Address")
        Catch ex As Exception
            DebugLog.Instance.LogException(System.Reflection.Assembly.GetExecutingAssembly().ManifestModule.ScopeName, ex)
            ' Every failure, including unrelated ones, reaches the caller with this single
            ' message, and the first exception survives only in the log.
            Throw New Exception("Impossible Source Address")
        End Try
    End Function

    ''' <summary>
    ''' TabID is a bare tab number that is compared with the decoded tab part of each entry.
    ''' Parameters are added grouped by kind, in the order of the blocks below, so that order is
    ''' also the order of the returned Collection.
    ''' </summary>
    Public Function GetMatchingParametersforTab(ByVal TabID As UInt16) As Collection

        Dim ParamCol As New Collection
        Dim ShiftBy As Integer
        Dim Bitmask As Integer
        If m_Hdr.HeaderVersion >= 7 Then
            ShiftBy = 8
            Bitmask = &HFF00
        Else
            ShiftBy = 12
            Bitmask = &HF000
        End If

        ' Sources
        For Each Src As Source In m_Sources
            ' A zero entry ends the TabGroups list for that item. An item is added once for each
            ' entry that matches, so an item placed in two groups of the same tab appears twice.
            For I As Integer = 0 To Src.TabGroups.Length - 1
                If Src.TabGroups(I) = 0 Then
                    Exit For
                End If
                ' Example, version 7: entry &H0305 and TabID 3 give (&H0305 And &HFF00) >> 8 = 3,
                ' so the item is added.
                If ((Src.TabGroups(I) And Bitmask) >> ShiftBy) = TabID Then
                    ParamCol.Add(Src)
                End If
            Next
        Next

        ' Variables
        For Each Var As Variable In m_Vars
            For I As Integer = 0 To Var.TabGroups.Length - 1
                If Var.TabGroups(I) = 0 Then
                    Exit For
                End If
                If ((Var.TabGroups(I) And Bitmask) >> ShiftBy) = TabID Then
                    ParamCol.Add(Var)
                End If
            Next
        Next

        ' 8bit Conf
        For Each Conf As Configureable8Bit In m_Confs8bit
            For I As Integer = 0 To Conf.TabGroups.Length - 1
                If Conf.TabGroups(I) = 0 Then
                    Exit For
                End If
                If ((Conf.TabGroups(I) And Bitmask) >> ShiftBy) = TabID Then
                    ParamCol.Add(Conf)
                End If
            Next
        Next

        ' 16bit Conf
        For Each Conf As Configureable16Bit In m_Confs16bit
            For I As Integer = 0 To Conf.TabGroups.Length - 1
                If Conf.TabGroups(I) = 0 Then
                    Exit For
                End If
                If ((Conf.TabGroups(I) And Bitmask) >> ShiftBy) = TabID Then
                    ParamCol.Add(Conf)
                End If
            Next
        Next

        ' 32bit Conf
        For Each Conf As Configureable32Bit In m_Confs32bit
            For I As Integer = 0 To Conf.TabGroups.Length - 1
                If Conf.TabGroups(I) = 0 Then
                    Exit For
                End If
                If ((Conf.TabGroups(I) And Bitmask) >> ShiftBy) = TabID Then
                    ParamCol.Add(Conf)
                End If
            Next
        Next

        ' Float Conf
        For Each Conf As ConfigureableFloat In m_ConfsFloat
            For I As Integer = 0 To Conf.TabGroups.Length - 1
                If Conf.TabGroups(I) = 0 Then
                    Exit For
                End If
                If ((Conf.TabGroups(I) And Bitmask) >> ShiftBy) = TabID Then
                    ParamCol.Add(Conf)
                End If
            Next
        Next

        ' Gear Tables
        For Each Tbl As GearTable In m_GearTables
            For I As Integer = 0 To Tbl.TabGroups.Length - 1
                If Tbl.TabGroups(I) = 0 Then
                    Exit For
                End If
                If ((Tbl.TabGroups(I) And Bitmask) >> ShiftBy) = TabID Then
                    ParamCol.Add(Tbl)
                End If
            Next
        Next

        ' Interp Tables
        For Each Tbl As InterpolationTable In m_InterpTables
            For I As Integer = 0 To Tbl.TabGroups.Length - 1
                If Tbl.TabGroups(I) = 0 Then
                    Exit For
                End If
                If ((Tbl.TabGroups(I) And Bitmask) >> ShiftBy) = TabID Then
                    ParamCol.Add(Tbl)
                End If
            Next
        Next

        ' Str Tables
        For Each Tbl As StringTable In m_StrTables
            For I As Integer = 0 To Tbl.TabGroups.Length - 1
                If Tbl.TabGroups(I) = 0 Then
                    Exit For
                End If
                If ((Tbl.TabGroups(I) And Bitmask) >> ShiftBy) = TabID Then
                    ParamCol.Add(Tbl)
                End If
            Next
        Next

        ' Function Tests
        For Each FnTest As FunctionTest In m_FunctionTest
            For I As Integer = 0 To FnTest.TabGroups.Length - 1
                If FnTest.TabGroups(I) = 0 Then
                    Exit For
                End If
                If ((FnTest.TabGroups(I) And Bitmask) >> ShiftBy) = TabID Then
                    ParamCol.Add(FnTest)
                End If
            Next
        Next

        ' Gear Maps
        For Each Map As GearMap In m_GearMaps
            ' Gear maps have a single TabGroup word, not an array, and a zero word means the map
            ' is not on any tab.
            If Map.TabGroup = 0 Then
                Continue For
            End If
            If ((Map.TabGroup And Bitmask) >> ShiftBy) = TabID Then
                ParamCol.Add(Map)
            End If
        Next

        ' 3D Maps
        For Each Map As _3DMap In m_3DMaps
            ' Each 3D map is also tested through its single TabGroup word.
            If ((Map.TabGroup And Bitmask) >> ShiftBy) = TabID Then
                ParamCol.Add(Map)
            End If
        Next

        Return ParamCol
    End Function

    ''' <summary>
    ''' Expects the output of GetMatchingParametersforTab for the same TabID. Returns the distinct
    ''' names of the groups that those parameters use within that tab, sorted by each group's
    ''' SortValue and then by name.
    ''' </summary>
    Public Function GetUniqueGroupsFromParamaters(ByVal ParamCol As Collection, ByVal TabID As UInt16) As String()
        Dim GroupCol As New List(Of Group)
        Dim GrpName As String = ""
        Dim Found As Boolean
        Dim ShiftBy As Integer
        Dim Bitmask As Integer
        If m_Hdr.HeaderVersion >= 7 Then
            ShiftBy = 8
            Bitmask = &HFF00
        Else
            ShiftBy = 12
            Bitmask = &HF000
        End If
        ' Each item's TabGroups array is read up to this many entries.
        Const MAX_NUM_OF_TABS As Integer = 4

        For Each Param As Object In ParamCol
            ' Select Case compares exact runtime types. A parameter whose type has no Case below,
            ' such as Configureable8Bit and ConfigureableFloat items from
            ' GetMatchingParametersforTab, adds no group.
            Select Case Param.GetType

                Case GetType(Source)
                    With CType(Param, Source)
                        For I As Integer = 0 To MAX_NUM_OF_TABS - 1
                            ' Unlike GetMatchingParametersforTab, the scan ends at the first entry
                            ' whose tab part is zero, even if its group part is not zero.
                            If (.TabGroups(I) And Bitmask) >> ShiftBy = 0 Then
                                Exit For
                            End If
                            If TabID = ((.TabGroups(I) And Bitmask) >> ShiftBy) Then
                                ' GetGroupNameFromID strips the tab part itself, so the whole
                                ' packed word can be passed. If no group has that number, the
                                ' entry is ignored.
                                If GetGroupNameFromID(.TabGroups(I), GrpName) Then
                                    ' Add Group to list
                                    Found = False
                                    ' Groups are de-duplicated by name, so a group shared by
                                    ' several parameters is listed once.
                                    For Each Grp As Group In GroupCol
                                        If Grp.Name = GrpName Then
                                            Found = True
                                            Exit For
                                        End If
                                    Next
                                    ' if not found add it
                                    If Not Found Then
                                        GroupCol.Add(GetGroupFromName(GrpName))
                                    End If
                                End If
                            End If
                        Next
                    End With

                Case GetType(Variable)
                    With CType(Param, Variable)
                        For I As Integer = 0 To MAX_NUM_OF_TABS - 1
                            If (.TabGroups(I) And Bitmask) >> ShiftBy = 0 Then
                                Exit For
                            End If
                            If TabID = ((.TabGroups(I) And Bitmask) >> ShiftBy) Then
                                If GetGroupNameFromID(.TabGroups(I), GrpName) Then
                                    ' Add Group to list
                                    Found = False
                                    For Each Grp As Group In GroupCol
                                        If Grp.Name = GrpName Then
                                            Found = True
                                            Exit For
                                        End If
                                    Next
                                    ' if not found add it
                                    If Not Found Then
                                        GroupCol.Add(GetGroupFromName(GrpName))
                                    End If
                                End If
                            End If
                        Next
                    End With

                Case GetType(Configureable16Bit)
                    With CType(Param, Configureable16Bit)
                        For I As Integer = 0 To MAX_NUM_OF_TABS - 1
                            If (.TabGroups(I) And Bitmask) >> ShiftBy = 0 Then
                                Exit For
                            End If
                            If TabID = ((.TabGroups(I) And Bitmask) >> ShiftBy) Then
                                If GetGroupNameFromID(.TabGroups(I), GrpName) Then
                                    ' Add Group to list
                                    Found = False
                                    For Each Grp As Group In GroupCol
                                        If Grp.Name = GrpName Then
                                            Found = True
                                            Exit For
                                        End If
                                    Next
                                    ' if not found add it
                                    If Not Found Then
                                        GroupCol.Add(GetGroupFromName(GrpName))
                                    End If
                                End If
                            End If
                        Next
                    End With

                Case GetType(Configureable32Bit)
                    With CType(Param, Configureable32Bit)
                        For I As Integer = 0 To MAX_NUM_OF_TABS - 1
                            If (.TabGroups(I) And Bitmask) >> ShiftBy = 0 Then
                                Exit For
                            End If
                            If TabID = ((.TabGroups(I) And Bitmask) >> ShiftBy) Then
                                If GetGroupNameFromID(.TabGroups(I), GrpName) Then
                                    ' Add Group to list
                                    Found = False
                                    For Each Grp As Group In GroupCol
                                        If Grp.Name = GrpName Then
                                            Found = True
                                            Exit For
                                        End If
                                    Next
                                    ' if not found add it
                                    If Not Found Then
                                        GroupCol.Add(GetGroupFromName(GrpName))
                                    End If
                                End If
                            End If
                        Next
                    End With

                Case GetType(InterpolationTable)
                    With CType(Param, InterpolationTable)
                        For I As Integer = 0 To MAX_NUM_OF_TABS - 1
                            If (.TabGroups(I) And Bitmask) >> ShiftBy = 0 Then
                                Exit For
                            End If
                            If TabID = ((.TabGroups(I) And Bitmask) >> ShiftBy) Then
                                If GetGroupNameFromID(.TabGroups(I), GrpName) Then
                                    ' Add Group to list
                                    Found = False
                                    For Each Grp As Group In GroupCol
                                        If Grp.Name = GrpName Then
                                            Found = True
                                            Exit For
                                        End If
                                    Next
                                    ' if not found add it
                                    If Not Found Then
                                        GroupCol.Add(GetGroupFromName(GrpName))
                                    End If
                                End If
                            End If
                        Next
                    End With

                Case GetType(StringTable)
                    With CType(Param, StringTable)
                        For I As Integer = 0 To MAX_NUM_OF_TABS - 1
                            If (.TabGroups(I) And Bitmask) >> ShiftBy = 0 Then
                                Exit For
                            End If
                            If TabID = ((.TabGroups(I) And Bitmask) >> ShiftBy) Then
                                If GetGroupNameFromID(.TabGroups(I), GrpName) Then
                                    ' Add Group to list
                                    Found = False
                                    For Each Grp As Group In GroupCol
                                        If Grp.Name = GrpName Then
                                            Found = True
                                            Exit For
                                        End If
                                    Next
                                    ' if not found add it
                                    If Not Found Then
                                        GroupCol.Add(GetGroupFromName(GrpName))
                                    End If
                                End If
                            End If
                        Next
                    End With

                Case GetType(GearTable)
                    With CType(Param, GearTable)
                        For I As Integer = 0 To MAX_NUM_OF_TABS - 1
                            If (.TabGroups(I) And Bitmask) >> ShiftBy = 0 Then
                                Exit For
                            End If
                            If TabID = ((.TabGroups(I) And Bitmask) >> ShiftBy) Then
                                If GetGroupNameFromID(.TabGroups(I), GrpName) Then
                                    ' Add Group to list
                                    Found = False
                                    For Each Grp As Group In GroupCol
                                        If Grp.Name = GrpName Then
                                            Found = True
                                            Exit For
                                        End If
                                    Next
                                    ' if not found add it
                                    If Not Found Then
                                        GroupCol.Add(GetGroupFromName(GrpName))
                                    End If
                                End If
                            End If
                        Next
                    End With

                Case GetType(GearMap)
                    With CType(Param, GearMap)
                        If (.TabGroup And Bitmask) >> ShiftBy = 0 Then
                            Exit For
                        End If
                        If TabID = ((.TabGroup And Bitmask) >> ShiftBy) Then
                            If GetGroupNameFromID(.TabGroup, GrpName) Then
                                ' Add Group to list
                                Found = False
                                For Each Grp As Group In GroupCol
                                    If Grp.Name = GrpName Then
                                        Found = True
                                        ' Leaves the Case as soon as the name is already present,
                                        ' which skips the add below in the same way that Found
                                        ' does in the other cases.
                                        Exit Select
                                    End If
                                Next
                                ' if not found add it
                                If Not Found Then
                                    GroupCol.Add(GetGroupFromName(GrpName))
                                End If
                            End If
                        End If
                    End With

                Case GetType(_3DMap)
                    With CType(Param, _3DMap)
                        If (.TabGroup And Bitmask) >> ShiftBy = 0 Then
                            Exit For
                        End If
                        If TabID = ((.TabGroup And Bitmask) >> ShiftBy) Then
                            If GetGroupNameFromID(.TabGroup, GrpName) Then
                                ' Add Group to list
                                Found = False
                                For Each Grp As Group In GroupCol
                                    If Grp.Name = GrpName Then
                                        Found = True
                                        Exit Select
                                    End If
                                Next
                                ' if not found add it
                                If Not Found Then
                                    GroupCol.Add(GetGroupFromName(GrpName))
                                End If
                            End If
                        End If
                    End With

                Case GetType(FunctionTest)
                    With CType(Param, FunctionTest)
                        For I As Integer = 0 To MAX_NUM_OF_TABS - 1
                            If (.TabGroups(I) And Bitmask) >> ShiftBy = 0 Then
                                Exit For
                            End If
                            If TabID = ((.TabGroups(I) And Bitmask) >> ShiftBy) Then
                                If GetGroupNameFromID(.TabGroups(I), GrpName) Then
                                    ' Add Group to list
                                    Found = False
                                    For Each Grp As Group In GroupCol
                                        If Grp.Name = GrpName Then
                                            Found = True
                                            Exit For
                                        End If
                                    Next
                                    ' if not found add it
                                    If Not Found Then
                                        GroupCol.Add(GetGroupFromName(GrpName))
                                    End If
                                End If
                            End If
                        Next
                    End With

            End Select
        Next

        ' sort
        GroupCol.Sort(Function(x, y)
                          ' Orders by SortValue, and by name when two groups share a SortValue.
                          ' Example: (1,"B"), (1,"A"), (0,"Z") becomes Z, A, B.
                          If (x.SortValue = y.SortValue) Then
                              Return x.Name.CompareTo(y.Name)
                          End If
                          Return x.SortValue.CompareTo(y.SortValue)
                      End Function)

        ' A non-zero count converts to True; the names are copied into an array in sorted order.
        If GroupCol.Count Then
            Dim Res(GroupCol.Count - 1) As String
            For I As Integer = 0 To Res.Length - 1
                Res(I) = GroupCol(I).Name
            Next
            Return Res
        End If

        ' Returns Nothing, not an empty array, when no group was found, so callers must check for
        ' Nothing before using the result.
        Return Nothing

    End Function

End Class
