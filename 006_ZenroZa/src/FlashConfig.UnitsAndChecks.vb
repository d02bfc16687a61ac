' Looks up, updates and checks named configuration items that are held in several typed
' collections on FlashConfig. GetUnitFromName and UpdateConfigurableFromName scan the collections
' in a fixed order and act on the first item whose Name matches. A successful update calls
' UpdateConfig(True), and the method returns the item's value as text. CheckMagicGain rescales
' stored numbers when the divider of a linked entry in m_Inputs differs from the gain the item
' last recorded, then records that divider, so a second call with unchanged inputs rescales
' nothing. Both overlap checks report the first clash found in m_DuplicateInfoStr and return
' False, or clear it and return True.
Option Explicit On
Option Strict On
Imports System.Reflection
Imports ZalviRio
Partial Public Class FlashConfig

    '/// <summary>
    '/// Try and get Units from name
    '/// </summary>
    '/// <returns>Unit String</returns>

    Public Function GetUnitFromName(Name As String) As String

        ' An empty name returns an empty string without any search, which differs from the "NA"
        ' returned when a non-empty name matches nothing.
        If Name.ToLower() = "" Then
            Return ""
        End If

        ' Collections are searched in this order and the first match wins, so a name present in
        ' two collections reports the units of the earlier one.
        For Each r As Variable In m_Vars
            If r.Name = Name Then
                Return r.Units
            End If
        Next
        For Each r As Configureable8Bit In m_Confs8bit
            If r.Name = Name Then
                Return r.Units.ToString
            End If
        Next
        For Each r As Configureable16Bit In m_Confs16bit
            If r.Name = Name Then
                Return r.Units.ToString
            End If
        Next
        For Each r As Configureable32Bit In m_Confs32bit
            If r.Name = Name Then
                Return r.Units.ToString
            End If
        Next
        For Each r As GearTable In m_GearTables
            If r.Name = Name Then
                Return r.LinkedUnit.ToString
            End If
        Next
        For Each r As Source In m_Sources
            If r.Name = Name Then
                Return r.Units
            End If
        Next
        ' Two-axis items return both units joined by a comma, x first: UnitX "A" and UnitY "B"
        ' give "A,B".
        For Each r As InterpolationTable In m_InterpTables
            If r.Name = Name Then
                Return r.UnitX + "," + r.UnitY
            End If
        Next
        ' Function tests and string tables are found but carry no unit, so they return an empty
        ' string rather than "NA".
        For Each r As FunctionTest In m_FunctionTest
            If r.Name = Name Then
                Return ""
            End If
        Next
        For Each r As GearMap In m_GearMaps
            If r.Name = Name Then
                Return r.xLinkedUnit + "," + r.yLinkedUnit
            End If
        Next
        For Each r As StringTable In m_StrTables
            If r.Name = Name Then
                Return ""
            End If
        Next
        For Each r As _3DMap In m_3DMaps
            If r.Name = Name Then
                Return r.xLinkedUnit + "," + r.yLinkedUnit
            End If
        Next
        Return "NA"
    End Function

    ''' <summary>
    ''' Only interpolation tables are searched; value picks the Y gain and storage type, and any
    ''' value outside 0 to 3 falls back to gain 1. Returns 1 when the first matching table is
    ''' changed and -1 when none matches. UpdateConfig is not called here.
    ''' </summary>
    Public Function UpdateDividerFromName(value As Integer, Name As String) As Integer
        Try
            For Each r As InterpolationTable In m_InterpTables
                If r.Name = Name Then
                    ' For example, value 2 sets GainY to 0.01 and TypeY to UINT8HUNDREDTHS.
                    Select Case (value)
                        Case 0
                            r.GainY = 1
                            r.m_InterpTable.TypeY = CONFIGURABLE_TYPE.UINT8
                        Case 1
                            r.GainY = 0.1
                            r.m_InterpTable.TypeY = CONFIGURABLE_TYPE.UINT8TENTHS
                        Case 2
                            r.GainY = 0.01
                            r.m_InterpTable.TypeY = CONFIGURABLE_TYPE.UINT8HUNDREDTHS
                        Case 3
                            r.GainY = 0.001
                            r.m_InterpTable.TypeY = CONFIGURABLE_TYPE.UINT8THOUSANDTHS
                        Case Else
                            r.GainY = 1
                            r.m_InterpTable.TypeY = CONFIGURABLE_TYPE.UINT8
                    End Select
                    Return 1
                End If
            Next
            Return -1
        Catch ex As Exception
            ' The exception is logged under the executing module's scope name and then thrown
            ' again to the caller.
            DebugLog.Instance.LogException([Assembly].GetExecutingAssembly.ManifestModule.ScopeName, ex)
            Throw ex
        End Try

    End Function

    ''' <summary>
    ''' Searches 16-bit and 32-bit configurables, gear tables, gear maps, interpolation tables,
    ''' string tables, function tests and 3D maps in that order; names found only among variables or
    ''' 8-bit configurables return an empty string. UpdateConfig(True) runs only when the item's
    ''' update reports a change, and the returned text is the item's value after the attempt, so a
    ''' rejected update returns the old value.
    ''' </summary>
    Public Function UpdateConfigurableFromName(Value As String, Name As String) As String
        For Each r As Configureable16Bit In m_Confs16bit
            If r.Name = Name Then
                If (r.UpdateValue(Value)) Then
                    UpdateConfig(True)
                End If
                Return r.Value
            End If
        Next
        For Each r As Configureable32Bit In m_Confs32bit
            If r.Name = Name Then
                If (r.UpdateValue(Value)) Then
                    UpdateConfig(True)
                End If
                Return r.Value
            End If
        Next
        For Each r As GearTable In m_GearTables
            If r.Name = Name Then
                If (r.UpdateValues(Value)) Then
                    UpdateConfig(True)
                End If
                ' Values are flattened row by row, two columns per row: TableLen 2 with rows
                ' (10,20) and (30,40) gives "10,20,30,40".
                Dim Temp As String = ""
                For i As Integer = 0 To r.TableLen - 1
                    For j As Integer = 0 To 1
                        Temp = Temp & r.Values(i, j) & ","
                    Next
                Next
                ' Removes the trailing comma; this expects at least one value to have been
                ' appended.
                Temp = Temp.Substring(0, Temp.Length - 1)
                Return Temp
            End If
        Next
        For Each r As GearMap In m_GearMaps
            If r.Name = Name Then
                If (r.UpdateValues(Value)) Then
                    UpdateConfig(True)
                End If
                Dim Temp As String = ""
                ' And 32767 keeps only the low 15 bits as the row count, so an xTableLen of 32771
                ' gives 3 rows; each row contributes yTableLen values.
                For i As Integer = 0 To (r.xTableLen And 32767) - 1
                    For j As Integer = 0 To r.yTableLen - 1
                        Temp = Temp & r.Values(i, j) & ","
                    Next
                Next
                Temp = Temp.Substring(0, Temp.Length - 1)
                Return Temp
            End If
        Next
        For Each r As InterpolationTable In m_InterpTables
            If r.Name = Name Then
                If (r.UpdateValues(Value)) Then
                    UpdateConfig(True)
                End If
                Dim tmp As String = ""

                For i As Integer = 0 To r.TableLen - 1
                    For j As Integer = 0 To 1
                        tmp = tmp & r.Values(i, j) & ","
                    Next
                Next
                tmp = tmp.Substring(0, tmp.Length - 1)
                Return tmp
            End If
        Next
        ' String tables store the text as given and always call UpdateConfig(True), with no update
        ' result to check.
        For Each r As StringTable In m_StrTables
            If r.Name = Name Then
                r.StringText = Value
                UpdateConfig(True)
                Return r.StringText
            End If
        Next
        ' Only "1" turns a test on; any other text turns it off. The reply is "On" or "Off", and
        ' UpdateConfig is not called.
        For Each r As FunctionTest In m_FunctionTest
            If r.Name = Name Then
                If (Value = "1") Then
                    r.TestOn = True
                    Return "On"
                Else
                    r.TestOn = False
                    Return "Off"
                End If
            End If
        Next
        For Each r As _3DMap In m_3DMaps
            If r.Name = Name Then
                If (r.UpdateValues(Value)) Then
                    UpdateConfig(True)
                End If
                Return r.ValueString
            End If
        Next
        Return ""
    End Function


    '/// <summary>
    '/// Update all the max gains that have an input link
    '/// </summary>

    Public Sub CheckMagicGain()

        ' InputLink is one-based, with 0 meaning unlinked, so entry InputLink - 1 of m_Inputs is
        ' used. A linked variable takes the input's units, and its value is rescaled by Divider /
        ' MagicGain: value 500, MagicGain 10 and Divider 100 give 500 / (10 / 100) = 5000. CUShort
        ' rounds the result and throws outside 0 to 65535.
        For Each Var As Variable In m_Vars
            If Var.m_Variable.VaribleInfo.InputLink <> 0 Then
                Var.Units = m_Inputs(Var.m_Variable.VaribleInfo.InputLink - 1).Units
                If Var.MagicGain <> m_Inputs(Var.m_Variable.VaribleInfo.InputLink - 1).Divider Then
                    Var.UpdateValue(CUShort(Double.Parse(Var.Value) / ((Var.MagicGain) / m_Inputs(Var.m_Variable.VaribleInfo.InputLink - 1).Divider)))
                    Var.MagicGain = m_Inputs(Var.m_Variable.VaribleInfo.InputLink - 1).Divider
                End If
            Else
                ' Unlinked variables take MagicGain as the reciprocal of their gain, so 0.1 gives
                ' 10; gains other than these four exact values leave MagicGain unchanged.
                Select Case Var.m_Variable.VaribleInfo.Gain
                    Case 1
                        Var.MagicGain = 1
                    Case 0.1
                        Var.MagicGain = 10
                    Case 0.01
                        Var.MagicGain = 100
                    Case 0.001
                        Var.MagicGain = 1000
                End Select
            End If
        Next

        ' 16-bit configurables are rescaled the same way as variables, but directly on
        ' m_Configurable.Value; 8-bit and 32-bit configurables are not touched here.
        For Each Conf As Configureable16Bit In m_Confs16bit
            If Conf.m_Configurable.ConfigurableInfo.InputLink <> 0 Then
                Conf.LinkedUnits = m_Inputs(Conf.m_Configurable.ConfigurableInfo.InputLink - 1).Units
                If Conf.MagicGain <> m_Inputs(Conf.m_Configurable.ConfigurableInfo.InputLink - 1).Divider Then
                    Conf.m_Configurable.Value = CUShort(Conf.m_Configurable.Value / ((Conf.MagicGain) / m_Inputs(Conf.m_Configurable.ConfigurableInfo.InputLink - 1).Divider))
                    Conf.MagicGain = m_Inputs(Conf.m_Configurable.ConfigurableInfo.InputLink - 1).Divider
                End If
            End If
        Next

        For Each GearT As GearTable In m_GearTables
            If GearT.InputLink <> 0 Then
                GearT.LinkedUnit = m_Inputs(GearT.InputLink - 1).Units
                If GearT.LinkedGain <> m_Inputs(GearT.InputLink - 1).Divider Then
                    ' The first TableLen entries of Table are rescaled as Short: 200 with
                    ' LinkedGain 10 and Divider 1 gives 200 / (10 / 1) = 20. CShort throws outside
                    ' -32768 to 32767.
                    For i As Integer = 0 To GearT.TableLen - 1
                        GearT.Table(i) = CShort(GearT.Table(i) / (GearT.LinkedGain / m_Inputs(GearT.InputLink - 1).Divider))
                    Next
                    GearT.LinkedGain = m_Inputs(GearT.InputLink - 1).Divider
                End If
            End If
        Next

        ' Gear map indexing uses a row stride of 11: the x pass rescales Table(0) to
        ' Table(xTableLen - 1), and the y pass rescales every eleventh entry starting at 0.
        For Each GearM As GearMap In m_GearMaps
            If GearM.xInputLink <> 0 Then
                GearM.xLinkedUnit = m_Inputs(GearM.xInputLink - 1).Units
                If GearM.xLinkedGain <> m_Inputs(GearM.xInputLink - 1).Divider Then
                    For i As Integer = 0 To GearM.xTableLen - 1
                        GearM.Table(i) = CShort(GearM.Table(i) / (GearM.xLinkedGain / m_Inputs(GearM.xInputLink - 1).Divider))
                    Next
                    GearM.xLinkedGain = m_Inputs(GearM.xInputLink - 1).Divider
                End If
            End If
            If GearM.yInputLink <> 0 Then
                GearM.yLinkedUnit = m_Inputs(GearM.yInputLink - 1).Units
                If GearM.yLinkedGain <> m_Inputs(GearM.yInputLink - 1).Divider Then
                    For i As Integer = 0 To GearM.yTableLen - 1
                        GearM.Table(i * 11) = CShort(GearM.Table(i * 11) / (GearM.yLinkedGain / m_Inputs(GearM.yInputLink - 1).Divider))
                    Next
                    GearM.yLinkedGain = m_Inputs(GearM.yInputLink - 1).Divider
                End If
            End If
            ' The z pass sets no unit and rescales entries i * 11 + 1 through i * 11 + xTableLen
            ' for each of the yTableLen rows; row 2 with xTableLen 3 covers indices 23, 24 and 25.
            If GearM.zInputLink <> 0 Then
                If GearM.zLinkedGain <> m_Inputs(GearM.zInputLink - 1).Divider Then
                    For i As Integer = 0 To GearM.yTableLen - 1
                        For j As Integer = 1 To GearM.xTableLen
                            GearM.Table(i * 11 + j) = CShort(GearM.Table(i * 11 + j) / (GearM.zLinkedGain / m_Inputs(GearM.zInputLink - 1).Divider))
                        Next
                    Next
                    GearM.zLinkedGain = m_Inputs(GearM.zInputLink - 1).Divider
                End If
            End If
        Next

        ' 3D maps follow the gear map pattern with a row stride of 12.
        For Each Map As _3DMap In m_3DMaps
            If Map.xInputLink <> 0 Then
                Map.xLinkedUnit = m_Inputs(Map.xInputLink - 1).Units
                If Map.xLinkedGain <> m_Inputs(Map.xInputLink - 1).Divider Then
                    For i As Integer = 0 To Map.xTableLen - 1
                        Map.Table(i) = CShort(Map.Table(i) / (Map.xLinkedGain / m_Inputs(Map.xInputLink - 1).Divider))
                    Next
                    Map.xLinkedGain = m_Inputs(Map.xInputLink - 1).Divider
                End If
            End If
            If Map.yInputLink <> 0 Then
                Map.yLinkedUnit = m_Inputs(Map.yInputLink - 1).Units
                If Map.yLinkedGain <> m_Inputs(Map.yInputLink - 1).Divider Then
                    For i As Integer = 0 To Map.yTableLen - 1
                        Map.Table(i * 12) = CShort(Map.Table(i * 12) / (Map.yLinkedGain / m_Inputs(Map.yInputLink - 1).Divider))
                    Next
                    Map.yLinkedGain = m_Inputs(Map.yInputLink - 1).Divider
                End If
            End If
            ' The z pass starts at row 1 and column 1 and stops one short of each length, so
            ' yTableLen 3 and xTableLen 3 rescale indices 13, 14, 25 and 26.
            If Map.zInputLink <> 0 Then
                If Map.zLinkedGain <> m_Inputs(Map.zInputLink - 1).Divider Then
                    For i As Integer = 1 To Map.yTableLen - 1
                        For j As Integer = 1 To Map.xTableLen - 1
                            Map.Table(i * 12 + j) = CShort(Map.Table(i * 12 + j) / (Map.zLinkedGain / m_Inputs(Map.zInputLink - 1).Divider))
                        Next
                    Next
                    Map.zLinkedGain = m_Inputs(Map.zInputLink - 1).Divider
                End If
            End If
        Next


        ' Interpolation tables are only handled when the header version is at least 11. Their
        ' rescale runs whenever they are linked, without first comparing dividers; when the old
        ' and new dividers are equal the ratio is 1 and the points keep their values.
        If m_Hdr.HeaderVersion >= 11 Then
            For Each r As InterpolationTable In m_InterpTables
                If r.m_InterpTable.InputLinkX <> 0 Then
                    r.UnitX = m_Inputs(r.m_InterpTable.InputLinkX - 1).Units
                    ' X points are the first DimensionLen And 32767 entries of TableDims.
                    For i As Integer = 0 To (r.m_InterpTable.DimensionLen And 32767) - 1
                        r.m_InterpTable.TableDims(i) = CShort(r.m_InterpTable.TableDims(i) / (r.DividerX / m_Inputs(r.m_InterpTable.InputLinkX - 1).Divider))
                    Next
                    r.DividerX = m_Inputs(r.m_InterpTable.InputLinkX - 1).Divider
                End If
                If r.m_InterpTable.InputLinkY <> 0 Then
                    r.UnitY = m_Inputs(r.m_InterpTable.InputLinkY - 1).Units
                    ' Y points start at half the TableDims length; a length of 20 with
                    ' DimensionLen 4 covers indices 10 to 13.
                    For i As Integer = r.m_InterpTable.TableDims.Length \ 2 To (r.m_InterpTable.TableDims.Length \ 2 + (r.m_InterpTable.DimensionLen And 32767)) - 1
                        r.m_InterpTable.TableDims(i) = CShort(r.m_InterpTable.TableDims(i) / (r.DividerY / m_Inputs(r.m_InterpTable.InputLinkY - 1).Divider))
                    Next
                    r.DividerY = m_Inputs(r.m_InterpTable.InputLinkY - 1).Divider
                End If

                ' minX starts at Int32.MaxValue and keeps the smallest X point, which is stored as
                ' MinX. MinX and MaxX are recomputed for every table, linked or not. With zero
                ' points they stay at Int32.MaxValue and Int32.MinValue.
                Dim maxX As Integer = Int32.MinValue
                Dim minX As Integer = Int32.MaxValue
                For i As Integer = 0 To (r.m_InterpTable.DimensionLen And 32767) - 1
                    If r.m_InterpTable.TableDims(i) > maxX Then
                        maxX = r.m_InterpTable.TableDims(i)
                    End If
                    If r.m_InterpTable.TableDims(i) < minX Then
                        minX = r.m_InterpTable.TableDims(i)
                    End If
                Next
                ' MinX and MaxX are set after the rescale above, so they hold the limits in the
                ' new divider's scale.
                r.m_InterpTable.MaxX = maxX
                r.m_InterpTable.MinX = minX
            Next
        End If
    End Sub

    '/// <summary>
    '/// We can't have two variables outputting on the same channel so check them
    '/// </summary>

    Public Function CheckOutputOverlap() As Boolean

        ' Every pair of output-type 16-bit configurables with different names is compared. An
        ' equal Value other than "None" is a clash, and the first pair found is described in the
        ' message. Items that share a name are never compared with each other.
        For Each Conf As Configureable16Bit In m_Confs16bit
            If Conf.Type = CONFIGURABLE_TYPE.VMM_TYPEOUTPUT Then
                For Each Conf2 As Configureable16Bit In m_Confs16bit
                    If Conf2.Type = CONFIGURABLE_TYPE.VMM_TYPEOUTPUT Then
                        If Conf2.Name <> Conf.Name Then
                            If Conf2.Value = Conf.Value Then
                                If Conf.Value <> "None" Then
                                    m_DuplicateInfoStr = Conf.Name + " and " + Conf2.Name + " both use " + Conf.Value
                                    Return False
                                End If
                            End If
                        End If
                    End If
                Next
            End If
        Next

        ' The message is cleared on success so that an earlier clash report does not remain.
        m_DuplicateInfoStr = ""
        Return True

    End Function

    Public Function CheckLoggerOverlap() As Boolean

        ' Every ordered pair of distinct channels is compared. A Source of 0 and an empty Name are
        ' treated as unset and never clash. Source is checked before Name, so a pair sharing both
        ' is reported as logged twice, and the message uses channel i's name.
        For i As Integer = 0 To m_LoggerChans.Count - 1
            For j As Integer = 0 To m_LoggerChans.Count - 1
                If i <> j Then
                    If m_LoggerChans(i).Source <> 0 Then
                        If m_LoggerChans(i).Source = m_LoggerChans(j).Source Then
                            m_DuplicateInfoStr = m_LoggerChans(i).Name + " is logged twice"
                            Return False
                        End If
                    End If
                    If m_LoggerChans(i).Name <> "" Then
                        If m_LoggerChans(i).Name = m_LoggerChans(j).Name Then
                            m_DuplicateInfoStr = m_LoggerChans(i).Name + " is duplicated"
                            Return False
                        End If
                    End If
                End If
            Next
        Next

        m_DuplicateInfoStr = ""
        Return True

    End Function
End Class
