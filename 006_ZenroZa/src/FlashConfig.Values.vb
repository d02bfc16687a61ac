' Answers the rest of the program's queries about the parameters held in the FlashConfig lists,
' and takes in live values read back by address. Lookups by name walk the lists in a fixed order
' and return the first item whose Name matches, so a name used in two lists resolves to the
' earlier list. UpdateFromAddress passes each incoming address and value to the inputs, then to
' the first matching source or variable, or else to a CAN input picked from address bits. The
' divider getters turn each table's gain into an integer scale, and for 3D maps without an input
' link they also store that scale back on the map.
Imports ZalviRio

Partial Public Class FlashConfig
    ''' <summary>
    ''' Keeps only the items of ParamCollection whose tab group, compared on its low byte, equals
    ''' the ID that GetGroupIDFromName gives for GroupName. It returns them sorted by Name in a new
    ''' Collection. Types are matched exactly, so items of any other type, including subclasses of
    ''' the listed ones, are dropped. If the group name does not resolve, the result is empty.
    ''' </summary>
    Public Function GetSortedParamsForGroup(ParamCollection As Collection, GroupName As String) As Collection
        Dim ReturnCollection As New Collection
        Dim ParamList As New List(Of Object)
        For Each Param As Object In ParamCollection
            Select Case Param.GetType
                Case GetType(Variable)
                    ' Up to four tab group slots are checked, and Exit For adds the item only once
                    ' even when several slots hold the group. Only the low 8 bits of a slot are
                    ' compared, so a slot holding &H0103 matches group ID 3.
                    For i = 0 To 3
                        Dim GroupID As UInt16
                        If GetGroupIDFromName(GroupName, GroupID) = True Then
                            If (CType(Param, Variable).TabGroups(i) And &HFF) = GroupID Then
                                ParamList.Add(Param)
                                Exit For
                            End If
                        End If
                    Next
                Case GetType(Source)
                    For i = 0 To 3
                        Dim GroupID As UInt16
                        If GetGroupIDFromName(GroupName, GroupID) = True Then
                            If (CType(Param, Source).TabGroups(i) And &HFF) = GroupID Then
                                ParamList.Add(Param)
                                Exit For
                            End If
                        End If
                    Next
                Case GetType(Configureable16Bit)
                    For i = 0 To 3
                        Dim GroupID As UInt16
                        If GetGroupIDFromName(GroupName, GroupID) = True Then
                            If (CType(Param, Configureable16Bit).TabGroups(i) And &HFF) = GroupID Then
                                ParamList.Add(Param)
                                Exit For
                            End If
                        End If
                    Next
                Case GetType(Configureable32Bit)
                    For i = 0 To 3
                        Dim GroupID As UInt16
                        If GetGroupIDFromName(GroupName, GroupID) = True Then
                            If (CType(Param, Configureable32Bit).TabGroups(i) And &HFF) = GroupID Then
                                ParamList.Add(Param)
                                Exit For
                            End If
                        End If
                    Next
                Case GetType(InterpolationTable)
                    For i = 0 To 3
                        Dim GroupID As UInt16
                        If GetGroupIDFromName(GroupName, GroupID) = True Then
                            If (CType(Param, InterpolationTable).TabGroups(i) And &HFF) = GroupID Then
                                ParamList.Add(Param)
                                Exit For
                            End If
                        End If
                    Next
                Case GetType(StringTable)
                    For i = 0 To 3
                        Dim GroupID As UInt16
                        If GetGroupIDFromName(GroupName, GroupID) = True Then
                            If (CType(Param, StringTable).TabGroups(i) And &HFF) = GroupID Then
                                ParamList.Add(Param)
                                Exit For
                            End If
                        End If
                    Next
                Case GetType(GearTable)
                    For i = 0 To 3
                        Dim GroupID As UInt16
                        If GetGroupIDFromName(GroupName, GroupID) = True Then
                            If (CType(Param, GearTable).TabGroups(i) And &HFF) = GroupID Then
                                ParamList.Add(Param)
                                Exit For
                            End If
                        End If
                    Next
                Case GetType(GearMap)
                    ' GearMap and _3DMap carry a single TabGroup instead of four slots, so one
                    ' comparison decides.
                    Dim GroupID As UInt16
                    If GetGroupIDFromName(GroupName, GroupID) = True Then
                        If (CType(Param, GearMap).TabGroup And &HFF) = GroupID Then
                            ParamList.Add(Param)
                        End If
                    End If
                Case GetType(_3DMap)
                    Dim GroupID As UInt16
                    If GetGroupIDFromName(GroupName, GroupID) = True Then
                        If (CType(Param, _3DMap).TabGroup And &HFF) = GroupID Then
                            ParamList.Add(Param)
                        End If
                    End If
                Case GetType(FunctionTest)
                    For i = 0 To 3
                        Dim GroupID As UInt16
                        If GetGroupIDFromName(GroupName, GroupID) = True Then
                            If (CType(Param, FunctionTest).TabGroups(i) And &HFF) = GroupID Then
                                ParamList.Add(Param)
                                Exit For
                            End If
                        End If
                    Next


            End Select
        Next

        ' Src1Name holds the name of the item at i and Src2Name the name of the one before it.
        ' Every item in ParamList is one of the ten types listed below, so both names are set on
        ' each step.
        Dim Swapped As Boolean = False
        Dim Src1Name As String = ""
        Dim Src2Name As String = ""
        Do
            Swapped = False
            ' With fewer than two items this loop body never runs, and the first pass ends the
            ' sort. Names are compared with the > operator, which follows the Option Compare
            ' setting in force.
            For i = 1 To ParamList.Count - 1
                Select Case ParamList(i).GetType
                    Case GetType(Variable)
                        Src1Name = CType(ParamList(i), Variable).Name
                    Case GetType(Source)
                        Src1Name = CType(ParamList(i), Source).Name
                    Case GetType(Configureable16Bit)
                        Src1Name = CType(ParamList(i), Configureable16Bit).Name
                    Case GetType(Configureable32Bit)
                        Src1Name = CType(ParamList(i), Configureable32Bit).Name
                    Case GetType(InterpolationTable)
                        Src1Name = CType(ParamList(i), InterpolationTable).Name
                    Case GetType(StringTable)
                        Src1Name = CType(ParamList(i), StringTable).Name
                    Case GetType(GearTable)
                        Src1Name = CType(ParamList(i), GearTable).Name
                    Case GetType(GearMap)
                        Src1Name = CType(ParamList(i), GearMap).Name
                    Case GetType(FunctionTest)
                        Src1Name = CType(ParamList(i), FunctionTest).Name
                    Case GetType(_3DMap)
                        Src1Name = CType(ParamList(i), _3DMap).Name
                End Select
                Select Case ParamList(i - 1).GetType
                    Case GetType(Variable)
                        Src2Name = CType(ParamList(i - 1), Variable).Name
                    Case GetType(Source)
                        Src2Name = CType(ParamList(i - 1), Source).Name
                    Case GetType(Configureable16Bit)
                        Src2Name = CType(ParamList(i - 1), Configureable16Bit).Name
                    Case GetType(Configureable32Bit)
                        Src2Name = CType(ParamList(i - 1), Configureable32Bit).Name
                    Case GetType(InterpolationTable)
                        Src2Name = CType(ParamList(i - 1), InterpolationTable).Name
                    Case GetType(StringTable)
                        Src2Name = CType(ParamList(i - 1), StringTable).Name
                    Case GetType(GearTable)
                        Src2Name = CType(ParamList(i - 1), GearTable).Name
                    Case GetType(GearMap)
                        Src2Name = CType(ParamList(i - 1), GearMap).Name
                    Case GetType(FunctionTest)
                        Src2Name = CType(ParamList(i - 1), FunctionTest).Name
                    Case GetType(_3DMap)
                        Src2Name = CType(ParamList(i - 1), _3DMap).Name
                End Select
                ' This is a bubble sort by name. Swapped records that a swap happened, and passes
                ' repeat until a pass makes none. The strict ">" leaves equal names in their
                ' original order.
                If Src2Name > Src1Name Then
                    Dim t = ParamList(i)
                    ParamList(i) = ParamList(i - 1)
                    ParamList(i - 1) = t
                    Swapped = True
                End If
            Next
        Loop While Swapped = True

        ' The sorted order is copied into a fresh 1-based Collection, and ParamCollection itself
        ' is left as it was.
        For Each Param As Object In ParamList
            ReturnCollection.Add(Param)
        Next
        Return ReturnCollection
    End Function
    ''' <summary>
    ''' Searches 8-bit, 16-bit and 32-bit configurables, interpolation tables, gear tables, gear
    ''' maps, string tables and 3D maps, in that order. It returns the first item named Name as
    ''' Object for the caller to cast. Variables, sources and function tests are not part of this
    ''' search. No match gives Nothing, and so does any exception during the walk, which is first
    ''' logged with this assembly's module name.
    ''' </summary>
    Public Function GetParamFromName(Name As String) As Object
        Try
            For Each Conf In m_Confs8bit
                If Conf.Name = Name Then
                    Return Conf

                End If
            Next
            For Each Conf In m_Confs16bit
                If Conf.Name = Name Then
                    Return Conf

                End If
            Next
            For Each Conf In m_Confs32bit
                If Conf.Name = Name Then
                    Return Conf

                End If
            Next
            For Each Table In m_InterpTables
                If Table.Name = Name Then
                    Return Table

                End If
            Next
            For Each Table In m_GearTables
                If Table.Name = Name Then
                    Return Table

                End If
            Next
            For Each Table In m_GearMaps
                If Table.Name = Name Then
                    Return Table

                End If
            Next
            For Each Table In m_StrTables
                If Table.Name = Name Then
                    Return Table

                End If
            Next
            For Each Table In m_3DMaps
                If Table.Name = Name Then
                    Return Table

                End If
            Next
            Return Nothing
        Catch ex As Exception
            DebugLog.Instance.LogException(System.Reflection.Assembly.GetExecutingAssembly().ManifestModule.ScopeName, ex)
            Return Nothing
        End Try
    End Function
    ''' <summary>
    ''' Returns the same list object the class holds, so any change a caller makes to it is seen
    ''' here too.
    ''' </summary>
    Public Function GetVariables() As List(Of Variable)
        Return m_Vars

    End Function
    Public Function GetCANOutputList() As Collection
        Try
            Return New Collection

        Catch ex As Exception
            DebugLog.Instance.LogException(System.Reflection.Assembly.GetExecutingAssembly().ManifestModule.ScopeName, ex)
            Return Nothing
        End Try

    End Function

    ''' <summary>
    ''' Returns the TestNumber of the first function test in m_FunctionTest that is switched on, or
    ''' 0 when none is on.
    ''' </summary>
    Public Function GetFunctionTest() As Byte
        For Each Test In m_FunctionTest
            If Test.TestOn Then
                Return Test.TestNumber
            End If
        Next
        Return 0
    End Function
    ''' <summary>
    ''' Returns True only when a source or variable took the value; updating a CAN input still
    ''' returns False.
    ''' </summary>
    Public Function UpdateFromAddress(Address As UInteger, Value As UInteger) As Boolean
        ' Every input is offered every address and value, before any source or variable is
        ' matched. This does not affect the return value. Inputs and CAN inputs take the value as
        ' the signed 32-bit number its bits stand for.
        Dim SignedValue As Int32 = CInt(CLng(Value) - If(Value > 2147483647UI, 4294967296L, 0L))
        For Each Input In m_Inputs
            Input.UpdateLiveValues(Address, SignedValue)
        Next
        ' Sources and variables compare only the low 24 bits of VarAddr, so an Address with any of
        ' its top 8 bits set never matches them. Sources are checked before variables, and the
        ' first match ends the call, so later entries with the same address are not updated.
        For Each Src In m_Sources
            If (Src.VarAddr And &HFFFFFF) = Address Then
                Src.UpdateValue(Value)
                Return True
            End If

        Next
        For Each V In m_Vars
            If (V.VarAddr And &HFFFFFF) = Address Then
                V.UpdateValue(Value)
                Return True
            End If
        Next
        ' CAN inputs are reached only when no source or variable matched. Bit 23 marks a CAN
        ' address and bits 16 to 22 give the index, so Address &H830010 selects m_CANInputs(3). An
        ' index at or beyond the list's count updates nothing.
        If (Address And &H800000) <> 0 Then
            For i = 0 To m_CANInputs.Count - 1
                If i = ((Address And &H7F0000) >> 16) Then
                    m_CANInputs(i).UpdateValue(SignedValue)
                End If
            Next
        End If
        Return False
    End Function
    ''' <summary>
    ''' Unlike UpdateFromAddress, this compares the whole VarAddr, so any bits above the low 24 must
    ''' match Address as well. Sources are searched before variables, and an unknown address gives
    ''' "NA".
    ''' </summary>
    Public Function GetValueFromAddress(Address As UInteger) As String
        For Each Src In m_Sources

            If Src.VarAddr = Address Then
                Return Src.Value
            End If
        Next
        For Each V In m_Vars
            If V.VarAddr = Address Then
                Return V.Value
            End If
        Next
        Return "NA"
    End Function
    ''' <summary>
    ''' Looks through the 8-bit, 16-bit and 32-bit configurables, then string tables, then function
    ''' tests. Numbers come back through ToString, string tables give their StringText, and a
    ''' function test gives "On" or "Off" from TestOn. An unknown name gives "NA".
    ''' </summary>
    Public Function GetValueFromName(Name As String) As String
        For Each Conf In m_Confs8bit
            If Conf.Name = Name Then
                Return Conf.Value.ToString
            End If
        Next
        For Each Conf In m_Confs16bit
            If Conf.Name = Name Then
                Return Conf.Value.ToString
            End If
        Next
        For Each Conf In m_Confs32bit
            If Conf.Name = Name Then
                Return Conf.Value.ToString
            End If
        Next
        For Each Conf In m_StrTables
            If Conf.Name = Name Then
                Return Conf.StringText
            End If
        Next
        For Each Conf In m_FunctionTest
            If Conf.Name = Name Then
                If Conf.TestOn Then
                    Return "On"
                Else
                    Return "Off"
                End If
            End If
        Next
        Return "NA"
    End Function
    ''' <summary>
    ''' Returns the Values grid of the gear map or 3D map with this name, searching gear maps first,
    ''' or Nothing when neither list has it.
    ''' </summary>
    Public Function GetValuesStringFromGearMap(Name As String) As String(,)
        For Each Item In m_GearMaps
            If Item.Name = Name Then
                Return Item.Values
            End If
        Next
        For Each Item In m_3DMaps
            If Item.Name = Name Then
                Return Item.Values
            End If
        Next
        Return Nothing
    End Function
    ''' <summary>
    ''' Gives the x divider for the named table. Gear maps return their stored xLinkedGain as it is,
    ''' while gear tables and unknown names give 1.
    ''' </summary>
    Public Function GetInterpxDividerFromName(Name As String) As Integer
        For Each Item In m_GearMaps
            If Item.Name = Name Then
                Return Item.xLinkedGain
            End If
        Next
        For Each Item In m_3DMaps
            If Item.Name = Name Then
                ' For a 3D map with no x input link, the gain is chosen from xType and written
                ' back onto the map before it is returned, so this call changes the map. For
                ' example, UINT8TENTHS gives 10 and any type not listed gives 1. A linked map
                ' keeps whatever xLinkedGain it already holds.
                If Item.xInputLink = 0 Then
                    Select Case Item.xType
                        Case CONFIGURABLE_TYPE.UINT8
                            Item.xLinkedGain = 1
                        Case CONFIGURABLE_TYPE.UINT8TENTHS
                            Item.xLinkedGain = 10
                        Case CONFIGURABLE_TYPE.UINT8HUNDREDTHS
                            Item.xLinkedGain = 100
                        Case CONFIGURABLE_TYPE.UINT8THOUSANDTHS
                            Item.xLinkedGain = 1000
                        Case Else
                            Item.xLinkedGain = 1
                    End Select

                End If
                Return Item.xLinkedGain
            End If
        Next
        For Each Item In m_InterpTables
            If Item.Name = Name Then
                ' Interpolation tables hold a gain, not a divider, so its reciprocal is taken and
                ' CInt rounds it to the nearest integer. GainX 0.1 gives 10, and GainX 0.01 gives
                ' 100.
                Return CInt(1 / Item.m_InterpTable.GainX)
            End If
        Next
        For Each Item In m_GearTables
            If Item.Name = Name Then
                Return 1
            End If
        Next
        Return 1
    End Function
    ''' <summary>
    ''' Follows the same steps as the x divider, using the y fields of gear maps and 3D maps and
    ''' GainY of interpolation tables.
    ''' </summary>
    Public Function GetInterpyDividerFromName(Name As String) As Integer
        For Each Item In m_GearMaps
            If Item.Name = Name Then
                Return Item.yLinkedGain
            End If
        Next
        For Each Item In m_3DMaps
            If Item.Name = Name Then
                If Item.yInputLink = 0 Then
                    Select Case Item.yType
                        Case CONFIGURABLE_TYPE.UINT8
                            Item.yLinkedGain = 1
                        Case CONFIGURABLE_TYPE.UINT8TENTHS
                            Item.yLinkedGain = 10
                        Case CONFIGURABLE_TYPE.UINT8HUNDREDTHS
                            Item.yLinkedGain = 100
                        Case CONFIGURABLE_TYPE.UINT8THOUSANDTHS
                            Item.yLinkedGain = 1000
                        Case Else
                            Item.yLinkedGain = 1
                    End Select

                End If
                Return Item.yLinkedGain
            End If
        Next
        For Each Item In m_InterpTables
            If Item.Name = Name Then
                Return CInt(1 / Item.m_InterpTable.GainY)
            End If
        Next
        For Each Item In m_GearTables
            If Item.Name = Name Then
                Return 1
            End If
        Next
        Return 1
    End Function
    ''' <summary>
    ''' Covers only gear maps and 3D maps. Any other name, including that of an interpolation table
    ''' or gear table, gives 1.
    ''' </summary>
    Public Function GetInterpzDividerFromName(Name As String) As Integer
        For Each Item In m_GearMaps
            If Item.Name = Name Then
                Return Item.zLinkedGain
            End If
        Next
        For Each Item In m_3DMaps
            If Item.Name = Name Then
                If Item.zInputLink = 0 Then
                    Select Case Item.zType
                        Case CONFIGURABLE_TYPE.UINT8
                            Item.zLinkedGain = 1
                        Case CONFIGURABLE_TYPE.UINT8TENTHS
                            Item.zLinkedGain = 10
                        Case CONFIGURABLE_TYPE.UINT8HUNDREDTHS
                            Item.zLinkedGain = 100
                        Case CONFIGURABLE_TYPE.UINT8THOUSANDTHS
                            Item.zLinkedGain = 1000
                        Case Else
                            Item.zLinkedGain = 1
                    End Select

                End If
                Return Item.zLinkedGain
            End If
        Next
        Return 1
    End Function
    ''' <summary>
    ''' Gear tables are searched first and return their LinkedGain. Interpolation tables then return
    ''' the rounded reciprocal of GainY, so GainY 0.1 gives 10, and any other name gives 1.
    ''' </summary>
    Public Function GetInterpDividerFromName(Name As String) As Integer
        For Each Item In m_GearTables
            If Item.Name = Name Then
                Return Item.LinkedGain
            End If
        Next
        For Each Item In m_InterpTables
            If Item.Name = Name Then
                Return CInt(1 / Item.m_InterpTable.GainY)
            End If
        Next
        Return 1
    End Function
    ''' <summary>
    ''' Gear tables, interpolation tables, gear maps and 3D maps are searched in that order. An
    ''' unknown name gives an empty array with both dimensions of length 0 rather than Nothing, so
    ''' its upper bounds read as -1 and loops over it do not run.
    ''' </summary>
    Public Function GetInterpValuesFromName(Name As String) As String(,)
        For Each Item In m_GearTables
            If Item.Name = Name Then
                Return Item.Values
            End If
        Next

        For Each Item In m_InterpTables
            If Item.Name = Name Then
                Return Item.Values
            End If
        Next
        For Each Item In m_GearMaps
            If Item.Name = Name Then
                Return Item.Values
            End If
        Next
        For Each Item In m_3DMaps
            If Item.Name = Name Then
                Return Item.Values
            End If
        Next
        Return New String(-1, -1) {}
    End Function
    ''' <summary>
    ''' Returns the x and y units joined by a comma, so UnitX "A" and UnitY "B" give "A,B". Gear
    ''' tables put the literal Gear in the x place, and an unknown name gives "NA".
    ''' </summary>
    Public Function GetUnitFromTableName(Name As String) As String
        For Each Item In m_InterpTables
            If Item.Name = Name Then
                Return Item.UnitX & "," & Item.UnitY
            End If
        Next
        For Each Item In m_GearMaps
            If Item.Name = Name Then
                Return Item.xLinkedUnit & "," & Item.yLinkedUnit
            End If
        Next
        For Each Item In m_GearTables
            If Item.Name = Name Then
                Return "Gear," & Item.LinkedUnit
            End If
        Next
        For Each Item In m_3DMaps
            If Item.Name = Name Then
                Return Item.xLinkedUnit & "," & Item.yLinkedUnit
            End If
        Next
        Return "NA"
    End Function
End Class
