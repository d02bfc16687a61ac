Imports System.IO
Imports ZenroZa
Imports K = DorriRo.Tests.ZenrozaImage.Kind

''' <summary>
''' The calibration model on images that ZenrozaImage builds: load, edit by name, save, compare,
''' history and merge.
''' </summary>
Public Class ZenroZaTests
    Private Const MapEdit As String = ",10.0,20.0,1000,1.5,2.5,2000,3.5,9.9"

    Private Shared Function Load(ByVal Bytes As Byte()) As FlashConfig
        Dim Ok As Boolean
        Dim Cfg As New FlashConfig(Bytes, Ok, Nothing)
        Assert.True(Ok)
        Return Cfg
    End Function

    ''' <summary>An image with a serial of its own, so its history file is its own too.</summary>
    Private Shared Function Unique() As ZenrozaImage
        Dim Img As ZenrozaImage = ZenrozaImage.Sample()
        Img.Serial = "H" & Guid.NewGuid().ToString("N").Substring(0, 8)
        Return Img
    End Function

    <Fact>
    Public Sub LoadsEveryKindOfRecord()
        Dim Cfg As FlashConfig = Load(ZenrozaImage.Sample().Build())
        Assert.Equal("TestBox", Cfg.ProductName)
        Assert.Equal("12.5", Cfg.GetValueFromName("Boost"))
        Assert.Equal("hello", Cfg.GetValueFromName("Str"))
        Assert.Equal("CANOut1", Cfg.m_CANOutputs(0).MessageName)
        Assert.Equal("bar,", Cfg.GetUnitFromName("Map3"))
        Assert.Equal(",10.0,20.0,1000,1.5,2.5,2000,3.5,4.5", Cfg.m_3DMaps(0).ValueString)
        ' Live words of signed variables above the positive maximum are negative values.
        Dim V8 As Variable = Cfg.m_Vars.Single(Function(v) v.Name = "V8")
        Dim V32 As Variable = Cfg.m_Vars.Single(Function(v) v.Name = "V32")
        V8.m_Variable.VaribleInfo.Type = &H8000US
        V32.m_Variable.VaribleInfo.Type = &H8000US
        Assert.True(Cfg.UpdateFromAddress(&H200UI, 200UI))
        Assert.True(Cfg.UpdateFromAddress(&H204UI, &HFFFFFFF6UI))
        Assert.Equal(-56L, V8.RawValue)
        Assert.Equal(-10L, V32.RawValue)
        ' A new source gain rescales In1's X half only; its alarm stays on the divider's scale.
        Dim In1 As Input = Cfg.m_Inputs(0)
        In1.AlarmMin = "12.5"
        In1.UpdateSrcGain(100)
        Assert.Equal("12.5", In1.AlarmMin)
    End Sub

    <Fact>
    Public Sub EditByNameRaisesTheChangedWords()
        Dim Img As ZenrozaImage = Unique()
        Dim Cfg As FlashConfig = Load(Img.Build())
        Dim Changed As New List(Of FlashConfig.ConfigChangedEventArgs)
        AddHandler Cfg.ConfigChanged, Sub(s, e) Changed.Add(e)
        Try
            Assert.Equal("13.0", Cfg.UpdateConfigurableFromName("13.0", "Boost"))
            ' The checksum word and the value's word, then the event that ends the comparison.
            Assert.Equal({126, Img.Offsets("Boost")}, Changed.FindAll(Function(e) Not e.Done).ConvertAll(Function(e) CInt(e.Offset)))
            Assert.True(Changed.Last().Done)
            Assert.Equal(130, BitConverter.ToUInt16(Cfg.FlashCfgBytes, Img.Offsets("Boost")))
        Finally
            File.Delete(Cfg.GetSaveHistoryFilePath(""))
        End Try
    End Sub

    <Fact>
    Public Sub NegativeValueOfASignedSettingIsStored()
        Dim Cfg As FlashConfig = Load(ZenrozaImage.Sample().Build())
        Cfg.Offline = True
        Cfg.m_Confs16bit.Single(Function(c) c.Name = "Boost").Type = &H801FUS ' type 31, signed
        Assert.Equal("-1.5", Cfg.UpdateConfigurableFromName("-1.5", "Boost"))
        ' A 32-bit setting keeps all 32 bits, signed or not.
        Dim C32 As Configureable32Bit = Cfg.m_Confs32bit.Single(Function(c) c.Name = "C32")
        C32.Type = &H8000US ' type 0, signed
        Assert.Equal("-1", Cfg.UpdateConfigurableFromName("-1", "C32"))
        C32.Type = 0
        Assert.Equal("4294967295", C32.Value)
        Assert.Equal("3000000001", Cfg.UpdateConfigurableFromName("3000000001", "C32"))
        C32.Type = &H801FUS : C32.m_Configurable.ConfigurableInfo.Gain = 0.1F ' type 31, signed
        Assert.Equal("-1.5", Cfg.UpdateConfigurableFromName("-1.5", "C32"))
    End Sub

    <Fact>
    Public Sub DefaultGearMapShowsAndSavesItsWholeGrid()
        Dim GM As New GearMap()
        Assert.Equal("10000", GM.Values(0, 11))
        Dim Data(299) As Byte
        GM.ToByteArray(Data, 0, 14)
        Assert.Equal(GM.ValueString, New GearMap(Data, 0, 14).ValueString)
    End Sub

    <Fact>
    Public Sub GearMapCellsKeepTheirSignAndClampAboveTheShortRange()
        Dim GM As New GearMap() ' cells linked with gain 10
        Assert.True(GM.UpdateValues(" ,R,N,1,2,3,4,5,6,-1000,-2.5,4000"))
        Assert.Equal({-1000S, -25S, Short.MaxValue}, {GM.Table(0), GM.Table(1), GM.Table(2)})
        ' Cells of an axis with no input link, and entries past the list, keep their values.
        GM.zInputLink = 0
        Assert.True(GM.UpdateValues(" ,R,N,1,2,3,4,5,6,-1000,7,8"))
        Assert.Equal({-25S, 2000S}, {GM.Table(1), GM.Table(22)})
        ' Bit 15 of the x length marks numeric x breakpoints; two columns are edited and listed.
        GM.xTableLen = &H8002US
        GM.zInputLink = 1
        Assert.True(GM.UpdateValues(" ,R,N,-1000,7,8"))
        Assert.StartsWith(" ,R,N,-1000,70,80,", GM.ValueString)
    End Sub

    <Fact>
    Public Sub SavedFileLoadsWithTheSameBytesAndValues()
        Dim Cfg As FlashConfig = Load(ZenrozaImage.Sample().Build())
        Cfg.Offline = True
        Assert.Equal(MapEdit, Cfg.UpdateConfigurableFromName(MapEdit, "Map3"))
        Dim FileName As String = Path.Combine(Path.GetTempPath(), Guid.NewGuid().ToString("N") & ".sic")
        Dim Bytes As Byte() = Nothing
        Try
            Assert.True(Cfg.SaveConfig(FileName))
            Assert.True(Cfg.LoadConfigFromFile(FileName, Bytes))
        Finally
            File.Delete(FileName)
        End Try
        Assert.Equal(Cfg.FlashCfgBytes, Bytes)
        Dim Again As FlashConfig = Load(Bytes)
        Assert.Equal(MapEdit, Again.m_3DMaps(0).ValueString)
    End Sub

    <Fact>
    Public Sub ComparisonListsOnlyTheChangedItems()
        Dim Bytes As Byte() = ZenrozaImage.Sample().Build()
        Dim Other As FlashConfig = Load(Bytes)
        Other.Offline = True
        Other.UpdateConfigurableFromName("13.0", "Boost")
        Other.UpdateConfigurableFromName(MapEdit, "Map3")
        Dim Diffs As List(Of FlashConfig.CalDifference) = Load(Bytes).GetListCalDifferences(Other)
        Assert.Equal({"Boost 12.5 13.0", "Map3  "}, Diffs.ConvertAll(Function(d) d.Name & " " & d.OriginalValue & " " & d.NewValue))
        Assert.Equal(FlashConfig.enumCalDifferenceType.Calibration_3DMap, Diffs(1).Type)
    End Sub

    <Fact>
    Public Sub EditByNameIsReadBackFromTheHistory()
        Dim Cfg As FlashConfig = Load(Unique().Build())
        Try
            Cfg.UpdateConfigurableFromName("13.0", "Boost")
            Dim Entry As FlashConfig.SaveConfigHistoryEntry = Cfg.GetLastSavedCalibration()
            Assert.Equal("Calibration item: Boost changed from 12.5 to 13.0 ", Entry.Description)
            Assert.Equal(Cfg.FlashCfgBytes, Entry.CalibrationData)
        Finally
            File.Delete(Cfg.GetSaveHistoryFilePath(""))
        End Try
    End Sub

    <Fact>
    Public Sub MergeTakesItemsByNameAndListsTheUnmatched()
        Dim Own As FlashConfig = Load(ZenrozaImage.Sample().Build())
        Own.Offline = True
        Dim Img As ZenrozaImage = ZenrozaImage.Sample()
        ZenrozaImage.W(Img.Add(K.Conf16, "Extra"), 36, &H101)
        Dim Other As FlashConfig = Load(Img.Build())
        Other.Offline = True
        Other.UpdateConfigurableFromName("13.0", "Boost")
        Other.UpdateConfigurableFromName(MapEdit, "Map3")
        ' In1 has a master gain there and none here, which the merge keeps.
        Other.m_Inputs(0).m_Input.MasterGain = 1
        ' Map3's x axis is unlinked there, so here it takes the gain of In1, its link 1.
        Other.m_3DMaps(0).xInputLink = 0

        Own.UpdateFromCfg(Other, False)
        Assert.Equal("13.0", Own.GetValueFromName("Boost"))
        Assert.Equal(MapEdit, Own.m_3DMaps(0).ValueString)
        Dim Unmatched As Collection = Nothing
        Dim Lost As List(Of String) = Nothing
        Assert.True(Own.GetUnMatchedCollection(Unmatched))
        Assert.Same(Other.m_Confs16bit(1), Assert.Single(Unmatched.Cast(Of Object)))
        Assert.True(Own.GetLostList(Lost))
        Assert.Equal({"Option Extra could not be matched"}, Lost)
    End Sub
End Class
