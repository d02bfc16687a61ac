' SignOffData is a serializable holder for one signal's settings and its latest value, and
' SignOffHelper saves and loads an ArrayList of them with BinaryFormatter. Loading goes through
' SignOffBinder, which admits only the ArrayList, SignOffData and Object() type names.
' CheckPreviousFileAndLoad reads the file path from the stored settings before calling
' DeSerialise.
Imports ZalviRio

<Serializable()> _
Public Class SignOffData
	
	Public Sub New()
		
	End Sub
	
	Private m_Name As String
	Public Property Name As String
		Get
			Return m_Name
		End Get
		Set(ByVal value As String)
			m_Name = value
		End Set
	End Property

	
	Private m_ID As Integer
	Public Property ID As Integer
		Get
			Return m_ID
		End Get
		Set(ByVal value As Integer)
			m_ID = value
		End Set
	End Property

	
	Private m_Startbit As Integer
	Public Property Startbit As Integer
		Get
			Return m_Startbit
		End Get
		Set(ByVal value As Integer)
			m_Startbit = value
		End Set
	End Property

	Private m_Length As Integer
	Public Property Length As Integer
		Get
			Return m_Length
		End Get
		Set(ByVal value As Integer)
			m_Length = value
		End Set
	End Property

	
	Private m_Gain As Double
	Public Property Gain As Double
		Get
			Return m_Gain
		End Get
		Set(ByVal value As Double)
			m_Gain = value
		End Set
	End Property
	
	''' <summary>
	''' New entries default to little-endian.
	''' </summary>
	Private m_BigEndian As Boolean = False
    Public Property BigEndian As Boolean
		Get
			Return m_BigEndian
		End Get
		Set(ByVal value As Boolean)
			m_BigEndian = value
		End Set
	End Property

	''' <summary>
	''' What the signal is to the sign-off test. The values are the positions of SignoffSetup's
	''' Style list (Demand, Feedback, Voltage, Pressure, Temperature, Current, Logged), which is
	''' what LoggerStyle stores; a Logged signal is only recorded.
	''' </summary>
	Public Enum LoggerStyle_t
		DemandLive = 0
		FeedbackLive = 1
		VoltageLive = 2
		PressureLive = 3
		TempLive = 4
		CurrentLive = 5
		ControlVariable = 6
	End Enum

	''' <summary>
	''' Holds a LoggerStyle_t value as a plain Integer, so out-of-range numbers are not rejected
	''' here.
	''' </summary>
	Private m_LoggerStyle As Integer
	Public Property LoggerStyle As Integer
		Get
			Return m_LoggerStyle
		End Get
		Set(ByVal value As Integer)
			m_LoggerStyle = value
		End Set
	End Property

	
	Private mUnit As String = ""
	Public Property Unit As String
		Get
			Return mUnit
		End Get
		Set(ByVal value As String)
			mUnit = value
		End Set
	End Property
	
	''' <summary>
	''' Numeric format string used by DataStr; the default "F0" shows whole numbers.
	''' </summary>
	Private mFormat As String = "F0"
	Public Property Format As String
		Get
			Return mFormat
		End Get
		Set(ByVal value As String)
			mFormat = value
		End Set
	End Property
	
	Private mData As Double = 0.0
	Public Property Data As Double
		Get
			Return mData
		End Get
		Set(ByVal value As Double)
			mData = value
		End Set
	End Property
	
	Public ReadOnly Property DataStr As String
		Get
			' E.g. Data 12.34 with Format "F1" and Unit "bar" gives "12.3 bar"; with the defaults
			' it gives "12 " with a trailing space.
			Return mData.ToString(mFormat) & " " & mUnit
		End Get
	End Property
	
	Private mSigned As Boolean = False

	Public Property Signed As Boolean
		Get
			Return mSigned
		End Get
		Set(ByVal value As Boolean)
			mSigned = value
		End Set
	End Property
	
	Private mSigTime As Integer
	Public Property SignalTime As Integer
		Get
			Return mSigTime
		End Get
		Set(ByVal value As Integer)
			mSigTime = value
		End Set
	End Property

End Class
                
Module SignOffHelper

	Private Class SignOffBinder
		Inherits System.Runtime.Serialization.SerializationBinder
		''' <summary>
		''' Returning Nothing lets the formatter resolve an allowed type normally; any other type
		''' name, whatever its assembly, throws and stops deserialisation.
		''' </summary>
		Public Overrides Function BindToType(ByVal assemblyName As String, ByVal typeName As String) As Type
			If typeName = GetType(ArrayList).FullName OrElse typeName = GetType(SignOffData).FullName OrElse typeName = GetType(Object()).FullName Then
				Return Nothing
			End If
			Throw New System.Runtime.Serialization.SerializationException("Type not allowed: " & typeName)
		End Function
	End Class

	Public Sub Serialise(ByVal AL As ArrayList, ByVal FileName As String)
		' File.Create overwrites any existing file at this path.
		Dim fs As System.IO.FileStream = System.IO.File.Create(FileName)
		Dim bf As System.Runtime.Serialization.Formatters.Binary.BinaryFormatter = New System.Runtime.Serialization.Formatters.Binary.BinaryFormatter()
		bf.Serialize(fs, AL)
		fs.Close()
	End Sub

	Public Sub DeSerialise(ByRef AL As ArrayList, ByVal FileName As String)
		Try
			Using fs As System.IO.FileStream = System.IO.File.Open(FileName, IO.FileMode.Open)
				Dim bf As System.Runtime.Serialization.Formatters.Binary.BinaryFormatter = New System.Runtime.Serialization.Formatters.Binary.BinaryFormatter()
				bf.Binder = New SignOffBinder()
				' AL is replaced only if deserialisation succeeds; on any failure the error is
				' logged and the caller's list is left as it was.
				AL = bf.Deserialize(fs)
			End Using
		Catch ex As Exception
			DebugLog.Instance.LogException(System.Reflection.Assembly.GetExecutingAssembly().ManifestModule.ScopeName, ex)
		End Try
	End Sub

	Public Sub CheckPreviousFileAndLoad(ByRef AL As ArrayList)
		Try
			' The stored value is a file path; the default "C:\" has no file name part, so nothing
			' is loaded until a file path has been saved.
			If System.IO.Path.GetFileName(GetSetting("ZalvaTia", "Directories", "SignOffDir", "C:\")) <> "" Then
				DeSerialise(AL, GetSetting("ZalvaTia", "Directories", "SignOffDir", "C:\"))
			End If
		Catch ex As Exception
			DebugLog.Instance.LogException(System.Reflection.Assembly.GetExecutingAssembly().ManifestModule.ScopeName, ex)
		End Try
	End Sub
	
End Module
