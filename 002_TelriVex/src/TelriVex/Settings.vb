' Holds the application's user preferences for camera transport, video display, file saving, image
' recording and support, saves them to an XML file with XmlSerializer, and exposes them to a
' property grid. Each setter compares the new value with the stored field and sets m_Changes only
' when they differ, so Changes reports unsaved edits until SaveSettings or a successful
' LoadSettings clears it. Most enum-typed properties are marked XmlIgnore and paired with hidden
' Integer twins, so the file carries those enums as numbers. LoadSettings reads the file into a
' temporary instance and copies its fields into the caller's instance, updating it in place rather
' than replacing it. bag_GetValue and bag_SetValue route a fixed set of properties through
' property-bag events.
Imports System
Imports System.Xml
Namespace TelriVex
''' <summary>
''' Instances are plain data holders. The only state that crosses instances is the three Shared
''' display fields: myDisplayNotation, myDisplayPrecision and gOverrideDisplayPrecision. Every
''' instance reads and writes those same values.
''' </summary>
Public Class Settings
	#Region "User Configuration variables"
	''' <summary>
	''' Field initializers give first values, but the parameterless constructor assigns most of
	''' these fields again. For any field it touches, the constructor's value is what a new instance
	''' holds. For example, myPreferredDeviceAccessMode starts as read-only here but ends as control
	''' after New(), and myStretchLiveVideo ends as True.
	''' </summary>
	Private myPreferredDriverType As Elvimex_FactoryDotNET.CFactory.EDriverType = Elvimex_FactoryDotNET.CFactory.EDriverType.driverTypeUndefined
	Private myVisibility As Elvimex_FactoryDotNET.Elvimex_FactoryWrapper.EConfVisibility = Elvimex_FactoryDotNET.Elvimex_FactoryWrapper.EConfVisibility.conf_vis_All
	Private myEnableAutoForceIP As Boolean = True
	Private myStretchLiveVideo As Boolean
	Private myRestoreLiveVideoWindow As Boolean = True
	Private myEnableColorInterpolation As Boolean = True
	Private myCheckForSubnetConflict As Boolean = True
	Private myShowZoomNavigation As Boolean = True
	Private myShowInfoWindow As Boolean = False
	Private myEnableMouseZoom As Boolean = True
	Private myEnableMouseCursorDisplay As Boolean = False
	Private myPreferredDeviceAccessMode As Elvimex_FactoryDotNET.Elvimex_FactoryWrapper.EDeviceAccessFlags = Elvimex_FactoryDotNET.Elvimex_FactoryWrapper.EDeviceAccessFlags.DEVICE_ACCESS_READONLY
	''' <summary>
	''' No initializer, so this holds the enum's zero value until a constructor runs. New() sets the
	''' bilinear algorithm, which matches the DefaultValue attribute on ColorInterpolationAlgorithm.
	''' </summary>
	Private myColorInterpolationAlgorithm As Elvimex_FactoryDotNET.Elvimex_FactoryWrapper.EColorInterpolationAlgorithm
	Private mySaveFileFormat As Elvimex_FactoryDotNET.Elvimex_FactoryWrapper.ESaveFileFormat = Elvimex_FactoryDotNET.Elvimex_FactoryWrapper.ESaveFileFormat.sfJPEG
	''' <summary>
	''' Stored as a Byte, so values 0 to 255 fit. The setter applies no further range check.
	''' </summary>
	Private mySaveFileEncoderParameter As Byte = 75
	''' <summary>
	''' The AcquisitionBufferCount setter keeps this above zero by throwing on 0. The copy
	''' constructor and LoadSettings write the field directly, so they take the source's value
	''' without that check.
	''' </summary>
	Private myBufferCount As UInteger = 5
	Private myEnablePacketResend As Boolean = True
	Private myPassCorruptFrames As Boolean = True
	Private myHexDisplay As Boolean = False
	Private myShowToolTips As Boolean = True
	Private mySkipImageDisplayWhenBusy As Boolean = True
	Private myDisplayTimestampAsMilliseconds As Boolean = False
	''' <summary>
	''' The AsyncImageRecordingCount setter keeps this nonzero. A stored 0 read from a file
	''' therefore throws during deserialization rather than being accepted.
	''' </summary>
	Private myAsyncImageRecordingCount As UInteger = 25
	Private myAsyncImageRecordingMode As Elvimex_FactoryDotNET.CCamera.AsyncImageRecordingMode = Elvimex_FactoryDotNET.CCamera.AsyncImageRecordingMode.amList
	Private myAsyncImageRecordingSkipCount As UInteger = 0
	Private myOptimizeAviWithMono8 As Boolean = True
	Private myPromptUserForAviCodec As Boolean = True
	Private myUseImageProcessingForAvi As Boolean = True
	Private myOpenDefaultAppWhenSavingSettings As Boolean = True
	Private myDefaultSupportEmailAddress As String = "camerasupport@kestrel.example"

	''' <summary>
	''' Set to True by a setter only when the new value differs from the stored one. Only
	''' SaveSettings, a successful LoadSettings and the Changes property clear it.
	''' </summary>
	Private m_Changes As Boolean = False
	Private myMulticastIPAddress As UInteger = 0
	''' <summary>
	''' No initializer and not assigned in New(), so a fresh instance holds False. bag_GetValue and
	''' bag_SetValue expose MulticastIPAddress only while this is True.
	''' </summary>
	Private myEnableMulticasting As Boolean
	Private myUse_ELVIMEX_Enumeration As Boolean = False

	#End Region


	#Region "GenTL Link selection"
	Private myDisplay_GenTL_Layers_from_Device_to_Transport As Boolean = True
	#End Region

	#Region "Camera Link Settings"
	Private myAutomaticallyProbeForCameraLink As Boolean = True
	Private myAutomaticallyUseHighestBaudForCameraLink As Boolean = False
	Private myShowCameraLinkWarningDialog As Boolean = True
	#End Region

	#Region "Factory Settings"
	Private myControlToolIsTopMostWindow As Boolean = False
	Private myEnablePlugins As Boolean = False
	''' <summary>
	''' Selects how timestamps are shown. The TimestampDisplayFormat setter keeps
	''' myDisplayTimestampAsMilliseconds in step with it, True only for MSec.
	''' </summary>
	Public Enum ETimestampDisplayFormat
		Ticks
		MSec
		PTP
	End Enum
	Private myETimestampDisplayFormat As ETimestampDisplayFormat = ETimestampDisplayFormat.Ticks
	Private myUseComPorts As Boolean = False
	Private myUseFgPorts As Boolean = True
	Private m_bEnableDisplayDuringAcquisition As Boolean = True
	''' <summary>
	''' -1 is stored by implicit conversion into the enum, so it need not match a named member. The
	''' DefaultValue attribute on ParallelProcessingMode uses the same -1, so a property grid treats
	''' it as the unmodified value.
	''' </summary>
	Private m_ParallelProcessingMode As Elvimex_FactoryDotNET.Elvimex_FactoryWrapper.EParallelProcessingMode = -1
	Private myEnableMultiSpectralDisplay As Boolean = True
	#End Region

	''' <summary>
	''' Each instance starts with its own empty collections. The TransportLayerList setters, the
	''' copy constructor and LoadSettings replace them with results of Clone rather than storing the
	''' caller's collection.
	''' </summary>
	Private myTransportEntryList32 As New TransportLayerCollection
	Private myTransportEntryList64 As New TransportLayerCollection
	''' <summary>
	''' Unlike the transport collections, this is replaced with the given reference by the
	''' LoggingProperties setter. The copy constructor and LoadSettings store a clone instead.
	''' </summary>
	Private myLoggingProperties As New LogSettings

	''' <summary>
	''' Parameterless constructor. XmlSerializer calls it when building an instance to fill from a
	''' file, and LoadSettings calls it for its fallback instance. It restores nearly every field to
	''' its default and leaves m_Changes False; field writes here bypass the setters, so nothing
	''' raises the flag.
	''' </summary>
	Public Sub New()
		MyBase.New()
		myPreferredDriverType = Elvimex_FactoryDotNET.CFactory.EDriverType.driverTypeUndefined
		myVisibility = Elvimex_FactoryDotNET.Elvimex_FactoryWrapper.EConfVisibility.conf_vis_All
		myEnableAutoForceIP = True
		myStretchLiveVideo = True
		myRestoreLiveVideoWindow = True
		myEnableColorInterpolation = True
		myCheckForSubnetConflict = True
		myShowZoomNavigation = True
		myShowInfoWindow = False
		myEnableMouseZoom = True
		myEnableMouseCursorDisplay = False
		myPreferredDeviceAccessMode = Elvimex_FactoryDotNET.Elvimex_FactoryWrapper.EDeviceAccessFlags.DEVICE_ACCESS_CONTROL
		myColorInterpolationAlgorithm = Elvimex_FactoryDotNET.Elvimex_FactoryWrapper.EColorInterpolationAlgorithm.ciaBilinear
		mySaveFileFormat = Elvimex_FactoryDotNET.Elvimex_FactoryWrapper.ESaveFileFormat.sfJPEG
		mySaveFileEncoderParameter = 75
		myBufferCount = 5
		myEnablePacketResend = True
		myPassCorruptFrames = True
		myHexDisplay = False
		myShowToolTips = True
		myDisplayTimestampAsMilliseconds = False
		' These three targets are Shared, so every call to New() resets them for all instances.
		' That includes the temporary instances made by LoadSettings and by XmlSerializer inside
		' Deserialize. The deserializer then writes the stored values back through
		' DisplayNotationInt, DisplayPrecision and OverrideDisplayPrecision, but only for elements
		' present in the file.
		myDisplayNotation = ELocalDisplayNotation.Automatic
		myDisplayPrecision = 5
		gOverrideDisplayPrecision = False
		myAsyncImageRecordingCount = 25
		myAsyncImageRecordingMode = Elvimex_FactoryDotNET.CCamera.AsyncImageRecordingMode.amList
		myAsyncImageRecordingSkipCount = 0
		myMulticastIPAddress = 0
		myOpenDefaultAppWhenSavingSettings = True
		myDefaultSupportEmailAddress = "camerasupport@kestrel.example"
		myUseImageProcessingForAvi	= True
		m_Changes	= False
		myUse_ELVIMEX_Enumeration = False
		myDisplay_GenTL_Layers_from_Device_to_Transport = True
		myAutomaticallyProbeForCameraLink = True
        myAutomaticallyUseHighestBaudForCameraLink = False
		myShowCameraLinkWarningDialog = True
		myControlToolIsTopMostWindow = False
		myEnablePlugins = False
		myETimestampDisplayFormat = ETimestampDisplayFormat.Ticks
		myUseComPorts = False
		myUseFgPorts = True
		m_bEnableDisplayDuringAcquisition = True
		m_ParallelProcessingMode = -1
		myEnableMultiSpectralDisplay = True
        myEnableWireSharkMode = False
	End Sub

	''' <summary>
	''' This property has been created to solve a problem seen with the XmlSerializer that remembers old values when you use the default copy-constructor!
	''' I.e. if you create a 'Settings' object with some default values then Serialize that object, and then Deserialize into a new 'Settings' object
	''' then you will be given a new Object with the wanted values. But if there where values inside that already existed in an older object then
	''' the values from the old object will still be seen as "changes" in the new Object. Since the default copy-constructor only copy the values
	''' you are not allowed to use that version.
	''' </summary>
	''' <param name="SourceSettings">The source settings that should be used to initialise this instance of a Settings class</param>
	Public Sub New(ByVal SourceSettings As Settings)
		' Copies field by field, m_Changes included, so the new instance reports the same unsaved
		' state as the source. SourceSettings must not be Nothing. This constructor does not run
		' the parameterless one, so it leaves the Shared display fields alone; both instances
		' already see the same values.
		MyBase.New()
		myPreferredDriverType = SourceSettings.myPreferredDriverType
		myVisibility = SourceSettings.myVisibility
		myStretchLiveVideo = SourceSettings.myStretchLiveVideo
		myShowZoomNavigation = SourceSettings.myShowZoomNavigation
		myShowInfoWindow = SourceSettings.myShowInfoWindow
		myEnableMouseZoom = SourceSettings.myEnableMouseZoom
		myEnableMouseCursorDisplay = SourceSettings.myEnableMouseCursorDisplay
		myRestoreLiveVideoWindow = SourceSettings.myRestoreLiveVideoWindow
		mySkipImageDisplayWhenBusy = SourceSettings.mySkipImageDisplayWhenBusy
		myEnableColorInterpolation = SourceSettings.myEnableColorInterpolation
		myColorInterpolationAlgorithm = SourceSettings.myColorInterpolationAlgorithm
		mySaveFileFormat = SourceSettings.mySaveFileFormat
		mySaveFileEncoderParameter = SourceSettings.mySaveFileEncoderParameter
		myHexDisplay = SourceSettings.myHexDisplay
		myDisplayTimestampAsMilliseconds = SourceSettings.myDisplayTimestampAsMilliseconds
		myShowToolTips = SourceSettings.myShowToolTips
		myAsyncImageRecordingCount = SourceSettings.myAsyncImageRecordingCount
		myAsyncImageRecordingMode = SourceSettings.myAsyncImageRecordingMode
		myAsyncImageRecordingSkipCount = SourceSettings.myAsyncImageRecordingSkipCount
		myOptimizeAviWithMono8 = SourceSettings.myOptimizeAviWithMono8
		myPromptUserForAviCodec = SourceSettings.myPromptUserForAviCodec
		myUseImageProcessingForAvi = SourceSettings.myUseImageProcessingForAvi
		myOpenDefaultAppWhenSavingSettings = SourceSettings.myOpenDefaultAppWhenSavingSettings
		myDefaultSupportEmailAddress	= SourceSettings.myDefaultSupportEmailAddress
		m_Changes	= SourceSettings.m_Changes
		myUse_ELVIMEX_Enumeration	= SourceSettings.myUse_ELVIMEX_Enumeration
		myDisplay_GenTL_Layers_from_Device_to_Transport = SourceSettings.myDisplay_GenTL_Layers_from_Device_to_Transport
		myEnableMulticasting = SourceSettings.myEnableMulticasting
		myMulticastIPAddress = SourceSettings.myMulticastIPAddress
		myEnablePacketResend = SourceSettings.myEnablePacketResend
		myBufferCount = SourceSettings.myBufferCount
		myPassCorruptFrames = SourceSettings.myPassCorruptFrames
		myEnableAutoForceIP = SourceSettings.myEnableAutoForceIP
		myCheckForSubnetConflict = SourceSettings.myCheckForSubnetConflict
		myPreferredDeviceAccessMode = SourceSettings.myPreferredDeviceAccessMode
		myAutomaticallyProbeForCameraLink = SourceSettings.myAutomaticallyProbeForCameraLink
		myAutomaticallyUseHighestBaudForCameraLink = SourceSettings.myAutomaticallyUseHighestBaudForCameraLink
		myShowCameraLinkWarningDialog = SourceSettings.myShowCameraLinkWarningDialog
		mySyncRemoteAndLocalDevices = SourceSettings.mySyncRemoteAndLocalDevices
		myUsbInstallationType = SourceSettings.myUsbInstallationType
		myRefreshPropertyGridAfterEdit = SourceSettings.myRefreshPropertyGridAfterEdit
		myPluginSearchPath = SourceSettings.myPluginSearchPath
		myControlToolIsTopMostWindow = SourceSettings.myControlToolIsTopMostWindow
		myEnablePlugins = SourceSettings.myEnablePlugins
		myETimestampDisplayFormat = SourceSettings.myETimestampDisplayFormat
		myUseComPorts = SourceSettings.myUseComPorts
		myUseFgPorts = SourceSettings.myUseFgPorts
		m_bEnableDisplayDuringAcquisition	= SourceSettings.m_bEnableDisplayDuringAcquisition
		m_ParallelProcessingMode = SourceSettings.m_ParallelProcessingMode
		myEnableMultiSpectralDisplay = SourceSettings.myEnableMultiSpectralDisplay
        myEnableWireSharkMode = SourceSettings.myEnableWireSharkMode

		' Copy each transport layer into this Settings Class
		If Not Me.myTransportEntryList32.Equals(SourceSettings.myTransportEntryList32) Then
			Me.myTransportEntryList32 = SourceSettings.myTransportEntryList32.Clone()
		End If
		If Not Me.myTransportEntryList64.Equals(SourceSettings.myTransportEntryList64) Then
			Me.myTransportEntryList64 = SourceSettings.myTransportEntryList64.Clone()
		End If
		' The logging settings follow the same rule: they are kept when Equals reports a match and
		' cloned from the source otherwise.
		If Not myLoggingProperties.Equals(SourceSettings.myLoggingProperties) Then
			Me.myLoggingProperties = SourceSettings.myLoggingProperties.Clone()
		End If
	End Sub

	''' <summary>
	''' Load settings from Filename into Setting class member variables
	''' </summary>
	Public Shared Sub LoadSettings(ByRef DesinationSettings As Settings, ByVal Filename As String)
		' Deserializes Filename into a temporary Settings, then copies each field into
		' DesinationSettings. That instance must already exist, because it is written through and
		' never replaced. The stream is closed on the success path, in the Catch and in the
		' Finally. Close on a stream that is already closed has no further effect, so the repeats
		' do no harm.
		Dim DeserializeStream As System.IO.FileStream = Nothing
		' Starts as a default instance, so the Catch has something to write if opening or
		' deserializing fails. After a successful Deserialize it is replaced by the object read
		' from the file.
		Dim DataStorage As New Settings
		' XmlSerializer reads and writes public read/write properties that are not marked
		' XmlIgnore. That is why the XmlIgnore enum properties are absent from the file and their
		' Integer twins carry the values. It is also why neither TransportLayerList property is
		' stored in the file.
		Dim serializer As New System.Xml.Serialization.XmlSerializer(GetType(Settings))
		Try
			' FileMode.Open throws when the file does not exist. Control then reaches the Catch,
			' which creates the file from a default instance. A first run with no settings file
			' therefore ends with a file holding the defaults.
			DeserializeStream = New System.IO.FileStream(Filename, System.IO.FileMode.Open)
			' Each stored element goes through its property setter, so validation runs during
			' Deserialize. A stored AcquisitionBufferCount or AsyncImageRecordingCount of 0, or a
			' negative DisplayPrecision, throws. A nonzero MulticastIPAddress outside the
			' multicast range opens the warning dialog. The setters also raise m_Changes on the
			' temporary object, and that flag is never copied across.
			DataStorage = DirectCast(serializer.Deserialize(DeserializeStream), Settings)
			' These are direct field writes rather than property calls. The destination therefore
			' gets no validation, no dialog and no m_Changes update from them.
			DesinationSettings.myVisibility = DataStorage.myVisibility
			DesinationSettings.myPreferredDriverType = DataStorage.myPreferredDriverType
			DesinationSettings.myStretchLiveVideo = DataStorage.myStretchLiveVideo
			DesinationSettings.myShowZoomNavigation = DataStorage.myShowZoomNavigation
			DesinationSettings.myShowInfoWindow = DataStorage.myShowInfoWindow
			DesinationSettings.myEnableMouseZoom = DataStorage.myEnableMouseZoom
			DesinationSettings.myEnableMouseCursorDisplay = DataStorage.myEnableMouseCursorDisplay
			DesinationSettings.myRestoreLiveVideoWindow = DataStorage.myRestoreLiveVideoWindow
			DesinationSettings.mySkipImageDisplayWhenBusy = DataStorage.mySkipImageDisplayWhenBusy
			DesinationSettings.myEnableColorInterpolation = DataStorage.myEnableColorInterpolation
			DesinationSettings.myColorInterpolationAlgorithm = DataStorage.myColorInterpolationAlgorithm
			DesinationSettings.mySaveFileFormat = DataStorage.mySaveFileFormat
			DesinationSettings.mySaveFileEncoderParameter = DataStorage.mySaveFileEncoderParameter
			DesinationSettings.myEnablePacketResend = DataStorage.myEnablePacketResend
			DesinationSettings.myHexDisplay = DataStorage.myHexDisplay
			DesinationSettings.myDisplayTimestampAsMilliseconds = DataStorage.myDisplayTimestampAsMilliseconds
			DesinationSettings.myShowToolTips = DataStorage.myShowToolTips
			DesinationSettings.mySkipImageDisplayWhenBusy = DataStorage.mySkipImageDisplayWhenBusy
			DesinationSettings.myAsyncImageRecordingCount = DataStorage.myAsyncImageRecordingCount
			DesinationSettings.myAsyncImageRecordingMode = DataStorage.myAsyncImageRecordingMode
			DesinationSettings.myAsyncImageRecordingSkipCount = DataStorage.myAsyncImageRecordingSkipCount
			DesinationSettings.myPromptUserForAviCodec = DataStorage.myPromptUserForAviCodec
			DesinationSettings.myOptimizeAviWithMono8 = DataStorage.myOptimizeAviWithMono8
			DesinationSettings.myUseImageProcessingForAvi = DataStorage.myUseImageProcessingForAvi
			DesinationSettings.myOpenDefaultAppWhenSavingSettings = DataStorage.myOpenDefaultAppWhenSavingSettings
			DesinationSettings.myDefaultSupportEmailAddress = DataStorage.myDefaultSupportEmailAddress
			' After a successful load the destination holds what the file holds, so it reports no
			' unsaved changes.
			DesinationSettings.m_Changes = False
			' Every assignment after the reset above is also a field write, so the destination's
			' flag stays False through the rest of the copy.
			DesinationSettings.myUse_ELVIMEX_Enumeration = DataStorage.myUse_ELVIMEX_Enumeration
			DesinationSettings.myDisplay_GenTL_Layers_from_Device_to_Transport = DataStorage.myDisplay_GenTL_Layers_from_Device_to_Transport
			DesinationSettings.myEnableMulticasting = DataStorage.myEnableMulticasting
			DesinationSettings.myMulticastIPAddress = DataStorage.myMulticastIPAddress
			DesinationSettings.myEnablePacketResend = DataStorage.myEnablePacketResend
			DesinationSettings.myBufferCount = DataStorage.myBufferCount
			DesinationSettings.myPassCorruptFrames = DataStorage.myPassCorruptFrames
			DesinationSettings.myEnableAutoForceIP = DataStorage.myEnableAutoForceIP 
			DesinationSettings.myCheckForSubnetConflict = DataStorage.myCheckForSubnetConflict 
			DesinationSettings.myPreferredDeviceAccessMode = DataStorage.myPreferredDeviceAccessMode
			DesinationSettings.myAutomaticallyProbeForCameraLink = DataStorage.myAutomaticallyProbeForCameraLink
			DesinationSettings.myAutomaticallyUseHighestBaudForCameraLink = DataStorage.myAutomaticallyUseHighestBaudForCameraLink
			DesinationSettings.myShowCameraLinkWarningDialog = DataStorage.myShowCameraLinkWarningDialog
			DesinationSettings.mySyncRemoteAndLocalDevices = DataStorage.mySyncRemoteAndLocalDevices
			DesinationSettings.myUsbInstallationType = DataStorage.myUsbInstallationType
			DesinationSettings.myRefreshPropertyGridAfterEdit = DataStorage.myRefreshPropertyGridAfterEdit
			DesinationSettings.myPluginSearchPath = DataStorage.myPluginSearchPath
			DesinationSettings.myControlToolIsTopMostWindow = DataStorage.myControlToolIsTopMostWindow
			DesinationSettings.myEnablePlugins = DataStorage.myEnablePlugins
			DesinationSettings.myETimestampDisplayFormat = DataStorage.myETimestampDisplayFormat
			DesinationSettings.myUseComPorts = DataStorage.myUseComPorts
			DesinationSettings.myUseFgPorts = DataStorage.myUseFgPorts
			DesinationSettings.m_bEnableDisplayDuringAcquisition = DataStorage.m_bEnableDisplayDuringAcquisition
			DesinationSettings.m_ParallelProcessingMode = DataStorage.m_ParallelProcessingMode
			DesinationSettings.myEnableMultiSpectralDisplay = DataStorage.myEnableMultiSpectralDisplay
            DesinationSettings.myEnableWireSharkMode = DataStorage.myEnableWireSharkMode

			' Transport sort area specific code
			DesinationSettings.myTransportEntryList32.Clear()
			DesinationSettings.myTransportEntryList32 = DataStorage.myTransportEntryList32.Clone()
			' Do we have changes or not
			Dim bHasChanged As Boolean = False
			' Compares the collection just stored with DataStorage's, first by Count and then item
			' by item with TransportLayer.Equals. A count mismatch, or the first unequal item,
			' sets bHasChanged and ends the loop.
			If DesinationSettings.myTransportEntryList32.Count = DataStorage.myTransportEntryList32.Count Then
				' Compare each member for equality
				For nCurrentItem As Integer = 0 To DesinationSettings.myTransportEntryList32.Count - 1
					Dim OrgItem As TransportLayer = DesinationSettings.myTransportEntryList32.Item(nCurrentItem)
					Dim NewItem As TransportLayer = DataStorage.myTransportEntryList32.Item(nCurrentItem)
					If Not OrgItem.Equals(NewItem) Then
						bHasChanged = True
						Exit For
					End If
				Next
			Else
				bHasChanged = True
			End If
			' When bHasChanged is set, the destination collection is cleared and cloned once more
			' from DataStorage. Either way, the destination ends holding a clone of DataStorage's
			' 32-bit collection.
			If bHasChanged Then
				' Copy each transport layer into this Settings Class
				DesinationSettings.myTransportEntryList32.Clear()
				DesinationSettings.myTransportEntryList32 = DataStorage.myTransportEntryList32.Clone()
			End If

			' Transport sort area specific code
			DesinationSettings.myTransportEntryList64.Clear()
			DesinationSettings.myTransportEntryList64 = DataStorage.myTransportEntryList64.Clone()

			' Do we have changes or not
			bHasChanged = False
			If DesinationSettings.myTransportEntryList64.Count = DataStorage.myTransportEntryList64.Count Then
				' Compare each member for equality
				For nCurrentItem As Integer = 0 To DesinationSettings.myTransportEntryList64.Count - 1
					Dim OrgItem As TransportLayer = DesinationSettings.myTransportEntryList64.Item(nCurrentItem)
					Dim NewItem As TransportLayer = DataStorage.myTransportEntryList64.Item(nCurrentItem)
					If Not OrgItem.Equals(NewItem) Then
						bHasChanged = True
						Exit For
					End If
				Next
			Else
				bHasChanged = True
			End If
			If bHasChanged Then
				' Copy each transport layer into this Settings Class
				DesinationSettings.myTransportEntryList64.Clear()
				DesinationSettings.myTransportEntryList64 = DataStorage.myTransportEntryList64.Clone()
			End If

			' The logging settings are cloned unconditionally, with no comparison step.
			DesinationSettings.myLoggingProperties = DataStorage.myLoggingProperties.Clone()
			DeserializeStream.Close()
		Catch
			' Any exception from opening, deserializing or copying lands here. The stream opened
			' with FileMode.Open allows other readers but not writers. It is therefore closed
			' before SaveSettings reopens the same path for writing.
			If Not DeserializeStream Is Nothing Then
				DeserializeStream.Close()
			End If
			' Rewrites Filename from DataStorage. DataStorage is a default instance when opening
			' or deserializing failed, or the deserialized data when a later copy step failed.
			' DesinationSettings keeps whichever fields were copied before the failure. Its
			' m_Changes is cleared only if the reset was reached. An exception thrown by this save
			' leaves LoadSettings.
			Settings.SaveSettings(DataStorage, Filename)
		Finally
			If Not DeserializeStream Is Nothing Then
				DeserializeStream.Close()
			End If
		End Try
	End Sub

	''' <summary>
	''' Save settings in Setting class member variables to Filename
	''' </summary>
	Public Shared Sub SaveSettings(ByRef SourceSettings As Settings, ByVal Filename As String)
		' Writes every public read/write property not marked XmlIgnore. The StreamWriter
		' constructor creates the file or overwrites an existing one. m_Changes is cleared only
		' after Serialize returns and the writer is closed, so a failed write leaves Changes True
		' and passes the exception to the caller.
		Dim serializer As New System.Xml.Serialization.XmlSerializer(GetType(Settings))

		' Create a file-stream for the Serializer to write to
		Dim mfs As New System.IO.StreamWriter(Filename)

		' Serialize the class into XML and send it to the stream
		serializer.Serialize(mfs, SourceSettings)
		mfs.Close()

		'Save the Changes status to be FALSE since we have saved the changes to disk!
		SourceSettings.m_Changes = False
	End Sub

	''' <summary>
	''' Answers a property-bag read by property name, reading through the public properties. Only
	''' the names tested here are answered; any other name leaves e.Value as it was.
	''' </summary>
	Public Sub bag_GetValue(ByVal sender As Object, ByVal e As Ralvavan.Windows.Forms.PropertySpecEventArgs)
		If (e.Property.Name = "EnableMulticasting") Then
			e.Value = Me.EnableMulticasting
		ElseIf (e.Property.Name = "MulticastIPAddress") Then
			' While EnableMulticasting is False, the consumer receives Nothing instead of the
			' stored address. The address itself is kept, so turning multicasting back on exposes
			' the old value again.
			If (Me.EnableMulticasting = True) Then
				e.Value = Me.MulticastIPAddress
			Else
				e.Value = Nothing
			End If
		ElseIf (e.Property.Name = "EnablePacketResend") Then
			e.Value = Me.EnablePacketResend
		ElseIf (e.Property.Name = "AcquisitionBufferCount") Then
			e.Value = Me.AcquisitionBufferCount
		ElseIf (e.Property.Name = "PassCorruptFrames") Then
			e.Value = Me.PassCorruptFrames
		ElseIf (e.Property.Name = "EnableAutomaticForceIP") Then
			e.Value = Me.EnableAutomaticForceIP
		ElseIf (e.Property.Name = "EnableSubnetConflictWarning") Then
			e.Value = Me.EnableSubnetConflictWarning
		ElseIf (e.Property.Name = "PreferredDeviceAccessMode") Then
			e.Value = Me.PreferredDeviceAccessMode
		ElseIf (e.Property.Name = "PreferredDriverType") Then
			e.Value = Me.PreferredDriverType
        ElseIf (e.Property.Name = "EnableWireSharkMode") Then
            e.Value = Me.EnableWireSharkMode
		End If
	End Sub
	''' <summary>
	''' Writes a property-bag value back through the matching setter, so validation and m_Changes
	''' behave as for any other edit. A Nothing value is ignored for every name, and unknown names
	''' do nothing.
	''' </summary>
	Public Sub bag_SetValue(ByVal sender As Object, ByVal e As Ralvavan.Windows.Forms.PropertySpecEventArgs)
		If (e.Property.Name = "EnableMulticasting") Then
			If Not e.Value Is Nothing Then Me.EnableMulticasting = Convert.ToBoolean(e.Value)
		ElseIf (e.Property.Name = "MulticastIPAddress") Then
			If Not e.Value Is Nothing Then
				' The address is accepted only while EnableMulticasting is True. Otherwise the
				' edit is dropped and the stored address is unchanged. An accepted value can still
				' open the range warning in the MulticastIPAddress setter.
				If (Me.EnableMulticasting = True) Then
					Me.MulticastIPAddress = Convert.ToUInt32(e.Value)
				End If
			End If
		ElseIf (e.Property.Name = "EnablePacketResend") Then
			If Not e.Value Is Nothing Then Me.EnablePacketResend = Convert.ToBoolean(e.Value)
		ElseIf (e.Property.Name = "AcquisitionBufferCount") Then
			' Convert.ToUInt32 throws OverflowException for a negative number, and the setter
			' throws for 0. Values of -1 or 0 therefore leave myBufferCount unchanged, and the
			' exception goes back to whatever raised the event.
			If Not e.Value Is Nothing Then Me.AcquisitionBufferCount = Convert.ToUInt32(e.Value)
		ElseIf (e.Property.Name = "PassCorruptFrames") Then
			If Not e.Value Is Nothing Then Me.PassCorruptFrames = Convert.ToBoolean(e.Value)
		ElseIf (e.Property.Name = "EnableAutomaticForceIP") Then
			If Not e.Value Is Nothing Then Me.EnableAutomaticForceIP = Convert.ToBoolean(e.Value)
		ElseIf (e.Property.Name = "EnableSubnetConflictWarning") Then
			If Not e.Value Is Nothing Then Me.EnableSubnetConflictWarning = Convert.ToBoolean(e.Value)
		ElseIf (e.Property.Name = "PreferredDeviceAccessMode") Then
			If Not e.Value Is Nothing Then
				' Enum-valued entries arrive from the bag as text. The text is looked up among the
				' entry's node values with FindEnumValue, and the found entry's Value is cast to
				' the device access flags enum.
				Dim node As Elvimex_FactoryDotNET.CNode = e.Property.Node
				Dim userString As String = e.Value.ToString()
				Dim enumValue As Elvimex_FactoryDotNET.CNode.IEnumValue = node.FindEnumValue(userString, True)
				Me.PreferredDeviceAccessMode = CType(enumValue.Value, Elvimex_FactoryDotNET.Elvimex_FactoryWrapper.EDeviceAccessFlags)
			End If
		ElseIf (e.Property.Name = "PreferredDriverType") Then
			If Not e.Value Is Nothing Then
				Dim node As Elvimex_FactoryDotNET.CNode = e.Property.Node

				Dim userString As String = e.Value.ToString()
				' The same text lookup as for the access mode, cast here to the driver type enum.
				Dim enumValue As Elvimex_FactoryDotNET.CNode.IEnumValue = node.FindEnumValue(userString, True)
				Me.PreferredDriverType = CType(enumValue.Value, Elvimex_FactoryDotNET.CFactory.EDriverType)
			End If
        ElseIf (e.Property.Name = "EnableWireSharkMode") Then
            If Not e.Value Is Nothing Then Me.EnableWireSharkMode = Convert.ToBoolean(e.Value)
		End If
	End Sub
	''' <summary>
	''' XmlIgnore keeps this enum out of the file; PreferredDriverTypeInt carries the same field as
	''' a number. The setter follows the pattern used across this class: compare with the stored
	''' value, set m_Changes only on a difference, then store.
	''' </summary>
	<System.Xml.Serialization.XmlIgnore()> _
	<System.ComponentModel.Browsable(True), System.ComponentModel.DefaultValue(Elvimex_FactoryDotNET.CFactory.EDriverType.driverTypeUndefined)> _
	<System.ComponentModel.Description("Preferred Driver Type used when opening the camera connection. This selects which driver (Filter Driver or Socket Driver) to choose as first priority when opening the camera connection.")> _
	<System.ComponentModel.Category("GigE Transport Layer")> _
	<System.ComponentModel.DisplayName("Preferred Driver Type")> _
	Public Property PreferredDriverType() As Elvimex_FactoryDotNET.CFactory.EDriverType
		Get
			Return myPreferredDriverType
		End Get
		Set(ByVal Value As Elvimex_FactoryDotNET.CFactory.EDriverType)
			If myPreferredDriverType <> Value Then
				m_Changes = True
			End If
			myPreferredDriverType = Value
		End Set
	End Property
	''' <summary>
	''' Hidden from the grid but visible to XmlSerializer, so this is the form in which the driver
	''' type is saved and loaded. The Integer is converted to the enum implicitly with no range
	''' check, so any number read from a file is stored, even one with no named member.
	''' </summary>
	<System.ComponentModel.Browsable(False)> _
	Public Property PreferredDriverTypeInt() As Integer
		Get
			Return myPreferredDriverType
		End Get
		Set(ByVal Value As Integer)
			If myPreferredDriverType <> Value Then
				m_Changes = True
			End If
			myPreferredDriverType = Value
		End Set
	End Property
	''' <summary>
	''' Rejects 0 with ArgumentOutOfRangeException before anything is stored or flagged, so a failed
	''' set leaves both the field and m_Changes unchanged. Setting 8 over the default 5 stores 8 and
	''' raises the flag. Setting 5 again over 5 stores it without raising the flag.
	''' </summary>
	<System.ComponentModel.Category("Image Acquisition")> _
	<System.ComponentModel.Browsable(False)> _
	<System.ComponentModel.DefaultValue(GetType(UInteger), "5")> _
	<System.ComponentModel.Description("Number of buffers allocated for the Image Acquisition (per camera). The number of buffers should not be set too high since this will require a lot of memory to be allocated.")> _
	<System.ComponentModel.DisplayName("Buffer Count")> _
	Public Property AcquisitionBufferCount() As UInteger
		Get
			Return myBufferCount
		End Get
		Set(ByVal Value As UInteger)
			If Value = 0 Then
				Throw New ArgumentOutOfRangeException("Acquisition Buffer Count", "Acquisition Buffer Count greater than 0 required")
			Else
				If myBufferCount <> Value Then
					m_Changes = True
				End If
				myBufferCount = Value
			End If
		End Set
	End Property
	''' <summary>
	''' Marked XmlIgnore and has no Integer twin, so SaveSettings does not write it. After
	''' LoadSettings, the destination therefore holds the value New() assigns to the temporary
	''' instance.
	''' </summary>
	<System.Xml.Serialization.XmlIgnore()> _
	<System.ComponentModel.Browsable(True)> _
	<System.ComponentModel.DefaultValue(Elvimex_FactoryDotNET.Elvimex_FactoryWrapper.EDeviceAccessFlags.DEVICE_ACCESS_CONTROL)> _
	<System.ComponentModel.Category("GigE Transport Layer")> _
	<System.ComponentModel.DisplayName("Preferred Device Access Mode")> _
	<System.ComponentModel.Description("Preferred Device Access Mode used when opening the camera connection. This setting makes it possible to deliberately open the camera connection in a specified mode (for instance in read-only mode) instead of the default mode which is 'Control'. Control means that it is allowed for other applications to connect to the camera using read-only mode.")> _
	Public Property PreferredDeviceAccessMode() As Elvimex_FactoryDotNET.Elvimex_FactoryWrapper.EDeviceAccessFlags
		Get
			Return myPreferredDeviceAccessMode
		End Get
		Set(ByVal Value As Elvimex_FactoryDotNET.Elvimex_FactoryWrapper.EDeviceAccessFlags)
			If myPreferredDeviceAccessMode <> Value Then
				m_Changes = True
			End If
			myPreferredDeviceAccessMode = Value
		End Set
	End Property

	<System.ComponentModel.Browsable(True)> _
	<System.ComponentModel.Category("GigE Transport Layer")> _
	<System.ComponentModel.DefaultValue(True)> _
	<System.ComponentModel.DisplayName("Enable Automatic Force IP")> _
	<System.ComponentModel.Description("Enable Automatic Force IP functionality during Device Discovery" & vbLf & _
	"If Automatic Force IP is enabled and inacessible cameras with wrong IP address and subnet are detected during Device Discovery then the cameras will be forced onto the same subnet as the Network Interface Card where they were dicovered." & vbLf & _
	"The new IP address for these cameras will automatically be allocated by the Transport Layer")> _
	Public Property EnableAutomaticForceIP() As Boolean
		Get
			Return myEnableAutoForceIP
		End Get
		Set(ByVal Value As Boolean)
			If myEnableAutoForceIP <> Value Then
				m_Changes = True
			End If
			myEnableAutoForceIP = Value
		End Set
	End Property
	''' <summary>
	''' Serialized and shown in the grid. It uses the same compare-then-flag setter as the other
	''' Boolean settings.
	''' </summary>
	<System.ComponentModel.DefaultValue(True), _
	System.ComponentModel.DisplayName("Enable Display During Acquisition"), _
	System.ComponentModel.Description("Enable or disable display during image acquisition. Use when display prevents accurate measurement of frame rate."), _
	System.ComponentModel.Category("Video Display")> _
	Public Property EnableDisplayDuringAcquisition() As Boolean
		Get
			Return m_bEnableDisplayDuringAcquisition
		End Get
		Set(ByVal value As Boolean)
			If m_bEnableDisplayDuringAcquisition <> value Then
				m_Changes = True
			End If
			m_bEnableDisplayDuringAcquisition = value
		End Set
	End Property

	<System.ComponentModel.DisplayName("Stretch Live Video")> _
	<System.ComponentModel.DefaultValue(True)> _
	<System.ComponentModel.Description("Stretch the images from the cameras in the Live Video window" & vbLf & "If the images are not stretched then a scroll-bar will be displayed")> _
	<System.ComponentModel.Category("Video Display")> _
	Public Property StretchLiveVideo() As Boolean
		Get
			Return myStretchLiveVideo
		End Get
		Set(ByVal Value As Boolean)
			If myStretchLiveVideo <> Value Then
				m_Changes = True
			End If
			myStretchLiveVideo = Value
		End Set
	End Property
	<System.ComponentModel.Description("Automatically save and restore the Live Video Window position and size when Image Acquisition is started. The position and size will be saved individually for each camera when Image Acquisition is stopped.")> _
	<System.ComponentModel.DisplayName("Restore Live Video Window")> _
	<System.ComponentModel.DefaultValue(True)> _
	<System.ComponentModel.Category("Video Display")> _
	Public Property RestoreLiveVideoWindow() As Boolean
		Get
			Return myRestoreLiveVideoWindow
		End Get
		Set(ByVal Value As Boolean)
			If myRestoreLiveVideoWindow <> Value Then
				m_Changes = True
			End If
			myRestoreLiveVideoWindow = Value
		End Set
	End Property
	<System.ComponentModel.DisplayName("Skip image display when busy")> _
	<System.ComponentModel.DefaultValue(True)> _
	<System.ComponentModel.Description("Skips the images display from the camera in the Live Video window if the image acquisition buffer in the Stream Channel is running full. The images will then only be displayed if no buffers are awaiting delivery")> _
	<System.ComponentModel.Category("Video Display")> _
	Public Property SkipImageDisplayWhenBusy() As Boolean
		Get
			Return mySkipImageDisplayWhenBusy
		End Get
		Set(ByVal Value As Boolean)
			If mySkipImageDisplayWhenBusy <> Value Then
				m_Changes = True
			End If
			mySkipImageDisplayWhenBusy = Value
		End Set
	End Property
	<System.ComponentModel.DisplayName("Enable Color Interpolation")> _
	<System.ComponentModel.DefaultValue(True)> _
	<System.ComponentModel.Description("Enable Bayer Color Interpolation? If the color interpolation is disabled then the raw Bayer CFA values will be shown instead of a color image.")> _
	<System.ComponentModel.Category("Video Display")> _
	Public Property EnableColorInterpolation() As Boolean
		Get
			Return myEnableColorInterpolation
		End Get
		Set(ByVal Value As Boolean)
			If myEnableColorInterpolation <> Value Then
				m_Changes = True
			End If
			myEnableColorInterpolation = Value
		End Set
	End Property

	''' <summary>
	''' Marked XmlIgnore; ParallelProcessingModeInt carries the value in the file.
	''' </summary>
	<System.ComponentModel.Category("Video Display"), _
	System.ComponentModel.Description("Allows the user to explicitly enable or disable parallel processing for the J_Image_FromRawToImageEx and J_Image_FromRawtoDIBEx functions."), _
	System.ComponentModel.DisplayName("Parallel Processing Mode"), _
	System.Xml.Serialization.XmlIgnore(), _
	System.ComponentModel.DefaultValue(CType(-1, Elvimex_FactoryDotNET.Elvimex_FactoryWrapper.EParallelProcessingMode))> _
	Public Property ParallelProcessingMode() As Elvimex_FactoryDotNET.Elvimex_FactoryWrapper.EParallelProcessingMode
		Get
			Return m_ParallelProcessingMode
		End Get
		Set(ByVal value As Elvimex_FactoryDotNET.Elvimex_FactoryWrapper.EParallelProcessingMode)
			If m_ParallelProcessingMode <> value Then
				m_Changes = True
			End If
			m_ParallelProcessingMode = value
		End Set
	End Property
	''' <summary>
	''' Reads and writes through the ParallelProcessingMode property rather than the field. Its
	''' setter repeats the difference test and sets m_Changes as well, so the check here gives the
	''' same result twice.
	''' </summary>
	<System.ComponentModel.Browsable(False)> _
	Public Property ParallelProcessingModeInt() As Integer
		Get
			Return ParallelProcessingMode
		End Get
		Set(ByVal value As Integer)
			If ParallelProcessingMode <> value Then
				m_Changes = True
			End If
			ParallelProcessingMode = value
		End Set
	End Property
	''' <summary>
	''' Marked XmlIgnore; ColorInterpolationAlgorithmInt carries the value in the file as a number.
	''' </summary>
	<System.ComponentModel.DefaultValue(Elvimex_FactoryDotNET.Elvimex_FactoryWrapper.EColorInterpolationAlgorithm.ciaBilinear), _
	System.ComponentModel.DisplayName("Color Interpolation"), _
	System.ComponentModel.Description("Select Color Interpolation Algorithm used for image display and save. This is only used for color cameras using Bayer Color Filter Arrays. Mono images are processed without interpolation. 'MultiProcessor' modes enable parallel-processing when used with multi-processor/core systems."), _
	System.ComponentModel.Category("Video Display"), _
	System.Xml.Serialization.XmlIgnore()> _
	Public Property ColorInterpolationAlgorithm() As Elvimex_FactoryDotNET.Elvimex_FactoryWrapper.EColorInterpolationAlgorithm
		Get
			Return myColorInterpolationAlgorithm
		End Get
		Set(ByVal Value As Elvimex_FactoryDotNET.Elvimex_FactoryWrapper.EColorInterpolationAlgorithm)
			If myColorInterpolationAlgorithm <> Value Then
				m_Changes = True
			End If
			myColorInterpolationAlgorithm = Value
		End Set
	End Property
	''' <summary>
	''' Hidden, serialized twin of ColorInterpolationAlgorithm. Any Integer is converted to the enum
	''' implicitly without a range check.
	''' </summary>
	<System.ComponentModel.Browsable(False)> _
	Public Property ColorInterpolationAlgorithmInt() As Integer
		Get
			Return myColorInterpolationAlgorithm
		End Get
		Set(ByVal Value As Integer)
			If myColorInterpolationAlgorithm <> Value Then
				m_Changes = True
			End If
			myColorInterpolationAlgorithm = Value
		End Set
	End Property
	<System.ComponentModel.DefaultValue(True)> _
	<System.ComponentModel.Description("Show the Zoom Navigation window? This will display a new window with buttons that makes it possible to both Zoom and Pan inside the Image View Window.")> _
	<System.ComponentModel.Category("Video Display")> _
	<System.ComponentModel.DisplayName("Show Zoom Navigation window")> _
	Public Property ShowZoomNavigation() As Boolean
		Get
			Return myShowZoomNavigation
		End Get
		Set(ByVal Value As Boolean)
			If myShowZoomNavigation <> Value Then
				m_Changes = True
			End If
			myShowZoomNavigation = Value
		End Set
	End Property
	<System.ComponentModel.Category("Video Display")> _
	<System.ComponentModel.Description("Show the Cursor Information window? This makes it possible to see cursor location and read the current pixel values by clicking with the mouse.")> _
	<System.ComponentModel.DisplayName("Show Cursor Information window")> _
	<System.ComponentModel.DefaultValue(False)> _
	Public Property ShowInfoWindow() As Boolean
		Get
			Return myShowInfoWindow
		End Get
		Set(ByVal Value As Boolean)
			If myShowInfoWindow <> Value Then
				m_Changes = True
			End If
			myShowInfoWindow = Value
		End Set
	End Property
	<System.ComponentModel.DefaultValue(True)> _
	<System.ComponentModel.DisplayName("Enable Mouse Zoom")> _
	<System.ComponentModel.Category("Video Display")> _
	<System.ComponentModel.Description("Enable Mouse Cursor Zoom Navigation? If this is enabled then it is possible to both Zoom and Pan inside the Image View Window by simply dragging the mouse cursor. SHIFT+drag will pan inside the image instead." & vbLf & "To go back to full image simply right-click the mouse inside the View Window.")> _
	Public Property EnableMouseZoom() As Boolean
		Get
			Return myEnableMouseZoom
		End Get
		Set(ByVal Value As Boolean)
			If myEnableMouseZoom <> Value Then
				m_Changes = True
			End If
			myEnableMouseZoom = Value
		End Set
	End Property
	<System.ComponentModel.Category("Video Display")> _
	<System.ComponentModel.DefaultValue(False)> _
	<System.ComponentModel.DisplayName("Enable Mouse Cursor Display")> _
	<System.ComponentModel.Description("Enable Mouse Cursor Display? If this is enabled and the 'Show Info Window' is enabled then the user will be able to see the mouse cursor location in the Image View Window as well as read the current pixel value by clicking the image with the left mouse button.")> _
	Public Property EnableMouseCursorDisplay() As Boolean
		Get
			Return myEnableMouseCursorDisplay
		End Get
		Set(ByVal Value As Boolean)
			If myEnableMouseCursorDisplay <> Value Then
				m_Changes = True
			End If
			myEnableMouseCursorDisplay = Value
		End Set
	End Property
	<System.ComponentModel.Browsable(True), _
	System.ComponentModel.Description("Enables check for possible subnet conflicts in a multi-NIC system and show warning to user if multiple NIC's have same subnet" & vbLf & "If cameras are connected to multiple NIC's with same subnet then only cameras on one of the NIC's will be available!"), _
	System.ComponentModel.Category("GigE Transport Layer"), _
	System.ComponentModel.DisplayName("Enable Subnet Conflict Warning?"), _
	System.ComponentModel.DefaultValue(True)> _
	Public Property EnableSubnetConflictWarning() As Boolean
		Get
			Return myCheckForSubnetConflict
		End Get
		Set(ByVal Value As Boolean)
			If myCheckForSubnetConflict <> Value Then
				m_Changes = True
			End If
			myCheckForSubnetConflict = Value
		End Set
	End Property
	<System.ComponentModel.Browsable(False)> _
	<System.ComponentModel.Description("Enable Image Packet Resend. This determines if the data stream driver will try to request any missing packets from the cameras or not.")> _
	<System.ComponentModel.Category("Image Acquisition")> _
	<System.ComponentModel.DisplayName("Enable packet-resend?")> _
	<System.ComponentModel.DefaultValue(True)> _
	Public Property EnablePacketResend() As Boolean
		Get
			Return myEnablePacketResend
		End Get
		Set(ByVal Value As Boolean)
			If myEnablePacketResend <> Value Then
				m_Changes = True
			End If
			myEnablePacketResend = Value
		End Set
	End Property
	<System.ComponentModel.Browsable(False)> _
	<System.ComponentModel.Description("Pass Corrupt Frames from Driver. This determines if the data stream driver will pass any corrupt frames to the application or not.")> _
	<System.ComponentModel.Category("Image Acquisition")> _
	<System.ComponentModel.DisplayName("Pass corrupt frames from driver?")> _
	<System.ComponentModel.DefaultValue(True)> _
	Public Property PassCorruptFrames() As Boolean
		Get
			Return myPassCorruptFrames
		End Get
		Set(ByVal Value As Boolean)
			If myPassCorruptFrames <> Value Then
				m_Changes = True
			End If
			myPassCorruptFrames = Value
		End Set
	End Property
	<System.ComponentModel.Description("This determines if the image stream from the cameras will be sent on a multicast IP address or directly to an uni-cast IP address." & vbLf & "The default value 0.0.0.0 is used for disabling the multicast functionality." & vbLf & "Note: The IP address range between 224.0.1.0 to 239.255.255.255 must be used for multicasting.")> _
	<System.ComponentModel.TypeConverterAttribute("UIEditors.IPAddressTypeConverter")> _
	<System.ComponentModel.Browsable(False)> _
	<System.ComponentModel.Category("Image Acquisition")> _
	<System.ComponentModel.DisplayName("Multicast IP address")> _
	<System.ComponentModel.DefaultValue(GetType(UInteger), "0")> _
	Public Property MulticastIPAddress() As UInteger
		Get
			Return myMulticastIPAddress
		End Get
		Set(ByVal Value As UInteger)
			If Value = 0 Then
				'Everything is OK
			ElseIf Value < &HE0000100UI OrElse Value > &HEFFFFFFFUI Then
				Dim result As DialogResult = MessageBox.Show("The IP address must be between 224.0.1.0 and 239.255.255.255 for multicasting!" & vbLf & "Do you want to use this address anyway?", "Multicast address warning!", MessageBoxButtons.YesNo, MessageBoxIcon.Warning, MessageBoxDefaultButton.Button2)
				' No exits the property, leaving myMulticastIPAddress and m_Changes untouched. Yes
				' falls through to the normal compare-and-store.
				If result = DialogResult.No Then Exit Property
			End If
			If myMulticastIPAddress <> Value Then
				m_Changes = True
			End If
			myMulticastIPAddress = Value
		End Set
	End Property
	<System.ComponentModel.Browsable(False)> _
	<System.ComponentModel.Description("Determines if multi-casting is enabled.")> _
	<System.ComponentModel.DisplayName("Enable Multicasting")> _
	<System.ComponentModel.Category("Image Acquisition")> _
	<System.ComponentModel.DefaultValue(False)> _
	Public Property EnableMulticasting() As Boolean
		Get
			Return myEnableMulticasting
		End Get
		Set(ByVal Value As Boolean)
			If myEnableMulticasting <> Value Then
				m_Changes = True
			End If
			myEnableMulticasting = Value
		End Set
	End Property
	''' <summary>
	''' Marked XmlIgnore; VisibilityInt carries the value in the file.
	''' </summary>
	<System.ComponentModel.DisplayName("Visibility Level")> _
	<System.ComponentModel.DefaultValue(Elvimex_FactoryDotNET.Elvimex_FactoryWrapper.EConfVisibility.conf_vis_All)> _
	<System.ComponentModel.Category("Look-and-feel")> _
	<System.Xml.Serialization.XmlIgnore()> _
	<System.ComponentModel.Description("Visibility filtering level used in the Feature Property Window" & vbLf & "If Guru is selected then all Features will be displayed.")> _
	Public Property Visibility() As Elvimex_FactoryDotNET.Elvimex_FactoryWrapper.EConfVisibility
		Get
			Return myVisibility
		End Get
		Set(ByVal Value As Elvimex_FactoryDotNET.Elvimex_FactoryWrapper.EConfVisibility)
			If myVisibility <> Value Then
				m_Changes = True
			End If
			myVisibility = Value
		End Set
	End Property
	''' <summary>
	''' Hidden, serialized twin of Visibility, converted to the enum implicitly without a range
	''' check.
	''' </summary>
	<System.ComponentModel.Browsable(False)> _
	Public Property VisibilityInt() As Integer
		Get
			Return myVisibility
		End Get
		Set(ByVal Value As Integer)
			If myVisibility <> Value Then
				m_Changes = True
			End If
			myVisibility = Value
		End Set
	End Property
	<System.ComponentModel.DefaultValue(False)> _
	<System.ComponentModel.Description("Display Integer nodes as HEX-numbers using '0x' notation")> _
	<System.ComponentModel.Category("Look-and-feel")> _
	<System.ComponentModel.DisplayName("HEX display")> _
	Public Property HexDisplay() As Boolean
		Get
			Return myHexDisplay
		End Get
		Set(ByVal Value As Boolean)
			If myHexDisplay <> Value Then
				m_Changes = True
			End If
			myHexDisplay = Value
		End Set
	End Property
	<System.ComponentModel.DefaultValue(True)> _
	<System.ComponentModel.Description("Display ToolTips containing additional information when the mouse cursor is placed over a control in the Control Tool user interface")> _
	<System.ComponentModel.Category("Look-and-feel")> _
	<System.ComponentModel.DisplayName("Display ToolTips")> _
	Public Property ShowToolTips() As Boolean
		Get
			Return myShowToolTips
		End Get
		Set(ByVal Value As Boolean)
			If myShowToolTips <> Value Then
				m_Changes = True
			End If
			myShowToolTips = Value
		End Set
	End Property
	''' <summary>
	''' Hidden from the grid. The TimestampDisplayFormat setter also writes this field whenever it
	''' is set, so whichever of the two is set last decides the value.
	''' </summary>
	<System.ComponentModel.Browsable(False), _
	System.ComponentModel.Description("Display the image acquisition timestamps as milliseconds instead of camera-specific 'ticks'"), _
	System.ComponentModel.Category("Look-and-feel"), _
	System.ComponentModel.DisplayName("Display Timestamps in Milliseconds"), _
	System.ComponentModel.DefaultValue(False)> _
	Public Property DisplayTimestampAsMilliseconds() As Boolean
		Get
			Return myDisplayTimestampAsMilliseconds
		End Get
		Set(ByVal Value As Boolean)
			If myDisplayTimestampAsMilliseconds <> Value Then
				m_Changes = True
			End If
			myDisplayTimestampAsMilliseconds = Value
		End Set
	End Property

	Public Enum ELocalDisplayNotation
		Automatic
		Fixed
		Scientific
	End Enum
	''' <summary>
	''' Shared, so one notation and one precision apply to the whole process. The instance
	''' properties DisplayNotation and DisplayPrecision read and write these fields. A change made
	''' through any instance raises only that instance's m_Changes.
	''' </summary>
	Public Shared myDisplayNotation As ELocalDisplayNotation = ELocalDisplayNotation.Automatic
	Public Shared myDisplayPrecision As Long = 5
	''' <summary>
	''' Marked XmlIgnore; DisplayNotationInt carries the shared notation in the file.
	''' </summary>
	<System.ComponentModel.Category("Look-and-feel")> _
	<System.ComponentModel.Description("Display Notation for Float node values in the Graphical User Interface. The Display Precision specifies the decimal precision. In both the fixed and scientific notations, the precision field specifies exactly how many digits to display after the decimal point, even if this includes trailing decimal zeros. The number of digits before the decimal point does not matter in this case. On the Automatic floating-point notation, the precision field specifies the maximum number of meaningful digits to display in total counting both those before and those after the decimal point. Notice that it is not a minimum and therefore it does not pad the displayed number with trailing zeros if the number can be displayed with less digits than the precision. If this node attribute has not been set for the feature then the Control Tool will use this default Notation instead.")> _
	<System.ComponentModel.DisplayName("Floating-Point Display Notation")> _
	<System.ComponentModel.DefaultValue(ELocalDisplayNotation.Automatic)> _
	<System.Xml.Serialization.XmlIgnore()> _
	Public Property DisplayNotation() As ELocalDisplayNotation
		Get
			Return myDisplayNotation
		End Get
		Set(ByVal Value As ELocalDisplayNotation)
			If myDisplayNotation <> Value Then
				m_Changes = True
			End If
			myDisplayNotation = Value
		End Set
	End Property
	''' <summary>
	''' Hidden from the grid but serialized, so this is how the shared notation is saved. When a
	''' file is deserialized, it writes straight into the Shared field, affecting every instance.
	''' </summary>
	<System.ComponentModel.Browsable(False)> _
	Public Property DisplayNotationInt() As Integer
		Get
			Return myDisplayNotation
		End Get
		Set(ByVal Value As Integer)
			If myDisplayNotation <> Value Then
				m_Changes = True
			End If
			myDisplayNotation = Value
		End Set
	End Property
	''' <summary>
	''' Shared like the notation and precision, and reset by every call to New().
	''' OverrideDisplayPrecision is its instance-level accessor.
	''' </summary>
	Public Shared gOverrideDisplayPrecision As Boolean = False
	''' <summary>
	''' Negative values throw before anything is stored. 0 and above are accepted, with no upper
	''' limit here. Because this property is serialized, a negative value in the file makes
	''' Deserialize fail and sends LoadSettings into its Catch.
	''' </summary>
	<System.ComponentModel.Category("Look-and-feel")> _
	<System.ComponentModel.Description("Display Precision for Float node values in the Graphical User Interface. The Display Precision specifies the decimal precision. In both the fixed and scientific notations, the precision field specifies exactly how many digits to display after the decimal point, even if this includes trailing decimal zeros. The number of digits before the decimal point does not matter in this case. On the Automatic floating-point notation, the precision field specifies the maximum number of meaningful digits to display in total counting both those before and those after the decimal point. Notice that it is not a minimum and therefore it does not pad the displayed number with trailing zeros if the number can be displayed with less digits than the precision. If this node attribute has not been set for the feature then the Control Tool will use this default Notation instead.")> _
	<System.ComponentModel.DisplayName("Floating-Point Display Precision")> _
	<System.ComponentModel.DefaultValue(GetType(Long), "5")> _
	Public Property DisplayPrecision() As Long
		Get
			Return myDisplayPrecision
		End Get
		Set(ByVal Value As Long)
			If Value < 0 Then
				Throw New ArgumentOutOfRangeException("DisplayPrecision", "The Display Precision need to be greater than or equal to 0")
			Else
				If myDisplayPrecision <> Value Then
					m_Changes = True
				End If
				myDisplayPrecision = Value
			End If
		End Set
	End Property
	''' <summary>
	''' Marked XmlIgnore; SaveFileFormatInt carries the format in the file.
	''' </summary>
	<System.ComponentModel.DisplayName("File Format")> _
	<System.ComponentModel.Description("File format used when images are saved to disk")> _
	<System.Xml.Serialization.XmlIgnore()> _
	<System.ComponentModel.DefaultValue(Elvimex_FactoryDotNET.Elvimex_FactoryWrapper.ESaveFileFormat.sfJPEG)> _
	<System.ComponentModel.Category("File Save")> _
	Public Property SaveFileFormat() As Elvimex_FactoryDotNET.Elvimex_FactoryWrapper.ESaveFileFormat
		Get
			Return mySaveFileFormat
		End Get
		Set(ByVal Value As Elvimex_FactoryDotNET.Elvimex_FactoryWrapper.ESaveFileFormat)
			If mySaveFileFormat <> Value Then
				m_Changes = True
			End If
			mySaveFileFormat = Value
		End Set
	End Property
	''' <summary>
	''' Marked XmlIgnore and has no Integer twin, so SaveSettings does not write it. LoadSettings
	''' therefore copies the value New() gives the temporary instance, 75.
	''' </summary>
	<System.ComponentModel.DefaultValue(GetType(Byte), "75")> _
	<System.ComponentModel.Description("Encoder parameter used when images are saved to disk. The meaning of the value depends on which File format that is selected. If Jpeg file format is selected this parameter specifies the Quality level for the jpeg file. Acceptable value range is 1 to 100, default is 75, 5-95 is useful range. Larger number goes toward higher quality and larger file size.")> _
	<System.Xml.Serialization.XmlIgnore()> _
	<System.ComponentModel.Category("File Save")> _
	<System.ComponentModel.DisplayName("Encoder parameter")> _
	Public Property SaveFileEncoderParameter() As Byte
		Get
			Return mySaveFileEncoderParameter
		End Get
		Set(ByVal Value As Byte)
			If mySaveFileEncoderParameter <> Value Then
				m_Changes = True
			End If
			mySaveFileEncoderParameter = Value
		End Set
	End Property
	''' <summary>
	''' Hidden, serialized twin of SaveFileFormat, converted to the enum implicitly without a range
	''' check.
	''' </summary>
	<System.ComponentModel.Browsable(False)> _
	Public Property SaveFileFormatInt() As Integer
		Get
			Return mySaveFileFormat
		End Get
		Set(ByVal Value As Integer)
			If mySaveFileFormat <> Value Then
				m_Changes = True
			End If
			mySaveFileFormat = Value
		End Set
	End Property
	''' <summary>
	''' 0 throws ArgumentOutOfRangeException before anything is stored or flagged. Any other
	''' UInteger is accepted.
	''' </summary>
	<System.ComponentModel.Category("Asynchronous Image Recording")> _
	<System.ComponentModel.Description("Total number of images to be recorded using the Asynchronous Image Recording")> _
	<System.ComponentModel.DisplayName("Recording Count")> _
	<System.ComponentModel.DefaultValue(GetType(UInteger), "25")> _
	Public Property AsyncImageRecordingCount() As UInteger
		Get
			Return myAsyncImageRecordingCount
		End Get
		Set(ByVal Value As UInteger)
			If Value = 0 Then
				Throw New ArgumentOutOfRangeException("AsyncImageRecordingCount", "Asynchronous Image Recording Count greater than 0 required")
			Else
				If myAsyncImageRecordingCount <> Value Then
					m_Changes = True
				End If
				myAsyncImageRecordingCount = Value
			End If
		End Set
	End Property
	''' <summary>
	''' Any UInteger is accepted, including the default 0, with no validation.
	''' </summary>
	<System.ComponentModel.DisplayName("Recording Skip Count")> _
	<System.ComponentModel.DefaultValue(GetType(UInteger), "0")> _
	<System.ComponentModel.Description("Number of images to be skipped during the Asynchronous Image Recording." & vbLf & "This can be used to slow down the recording speed and create slow-motion recordings.")> _
	<System.ComponentModel.Category("Asynchronous Image Recording")> _
	Public Property AsyncImageRecordingSkipCount() As UInteger
		Get
			Return myAsyncImageRecordingSkipCount
		End Get
		Set(ByVal Value As UInteger)
			If myAsyncImageRecordingSkipCount <> Value Then
				m_Changes = True
			End If
			myAsyncImageRecordingSkipCount = Value
		End Set
	End Property
	''' <summary>
	''' Marked XmlIgnore; AsyncImageRecordingModeInt carries the mode in the file.
	''' </summary>
	<System.ComponentModel.Description("Asynchronous Image Recording Mode." & vbLf & "In List mode the recording is automatically stopped when the buffer is filled up." & vbLf & "In Cyclic Buffer mode the recording will continue but the oldest image will automatically be overwritten.")> _
	<System.ComponentModel.DisplayName("Recording mode")> _
	<System.ComponentModel.DefaultValue(Elvimex_FactoryDotNET.CCamera.AsyncImageRecordingMode.amList)> _
	<System.ComponentModel.Category("Asynchronous Image Recording")> _
	<System.Xml.Serialization.XmlIgnore()> _
	Public Property AsyncImageRecordingMode() As Elvimex_FactoryDotNET.CCamera.AsyncImageRecordingMode
		Get
			Return myAsyncImageRecordingMode
		End Get
		Set(ByVal Value As Elvimex_FactoryDotNET.CCamera.AsyncImageRecordingMode)
			If myAsyncImageRecordingMode <> Value Then
				m_Changes = True
			End If
			myAsyncImageRecordingMode = Value
		End Set
	End Property
	''' <summary>
	''' Hidden, serialized twin of AsyncImageRecordingMode, converted to the enum implicitly without
	''' a range check.
	''' </summary>
	<System.ComponentModel.Browsable(False)> _
	Public Property AsyncImageRecordingModeInt() As Integer
		Get
			Return myAsyncImageRecordingMode
		End Get
		Set(ByVal Value As Integer)
			If myAsyncImageRecordingMode <> Value Then
				m_Changes = True
			End If
			myAsyncImageRecordingMode = Value
		End Set
	End Property
	<System.ComponentModel.Category("Asynchronous Image Recording"), _
	System.ComponentModel.DefaultValue(True), _
	System.ComponentModel.Description("Optimize the AVI-file creation for Mono8 pixel format." & vbLf & "Some of the VfW Codecs are able to create AVI files from 8-bit monochrome bitmaps. This can be used to make the AVI files more compact but in some cases the palette will be incorrect."), _
	System.ComponentModel.DisplayName("Optimize the AVI-file creation for Mono8")> _
	Public Property OptimizeAviFileCreationForMono8() As Boolean
		Get
			Return myOptimizeAviWithMono8
		End Get
		Set (ByVal Value As Boolean)
			If myOptimizeAviWithMono8 <> Value Then
				m_Changes = True
			End If
			myOptimizeAviWithMono8 = Value
		End Set
	End Property
	<System.ComponentModel.Description("Prompt the user about which VfW Codec to use when an AVI file is created from the recorded images." & vbLf & "The user will be able to select from a list of installed VfW Codecs (Note that not all codecs will work with the Kestrel Control Tool)" & vbLf & "If the user is not prompted then the 'Full Frames (uncompressed)' codec will be used as default codec.")> _
	<System.ComponentModel.DisplayName("Prompt user for AVI Encoder")> _
	<System.ComponentModel.Category("Asynchronous Image Recording")> _
	<System.ComponentModel.DefaultValue(True)> _
	Public Property PromptUserForAviCodec() As Boolean
		Get
			Return myPromptUserForAviCodec
		End Get
		Set(ByVal Value As Boolean)
			If myPromptUserForAviCodec <> Value Then
				m_Changes = True
			End If
			myPromptUserForAviCodec = Value
		End Set
	End Property

	<System.ComponentModel.DefaultValue(True), _
	System.ComponentModel.DisplayName("Open settings file after save"), _
	System.ComponentModel.Description("Select if the camera settings file should be opened using the default rtf-file viewer after it has been saved to disk."), _
	System.ComponentModel.Category("Support")> _
	Public Property OpenDefaultApplicationAfterSavingCameraSettings() As Boolean
		Get
			Return myOpenDefaultAppWhenSavingSettings
		End Get
		Set(ByVal Value As Boolean)
			If myOpenDefaultAppWhenSavingSettings <> Value Then
				m_Changes = True
			End If
			myOpenDefaultAppWhenSavingSettings = Value
		End Set
	End Property
	<System.ComponentModel.Description("Default support EMail address to be used when sending the currently selected cameras settings"), _
	System.ComponentModel.Category("Support"), _
    System.ComponentModel.DefaultValue("camerasupport@kestrel.example"), _
	System.ComponentModel.DisplayName("Support EMail Address")> _
	Public Property DefaultSupportEmailAddress() As String
		Get
			Return myDefaultSupportEmailAddress
		End Get
		Set (ByVal Value As String)
			' String.Equals is ordinal and case-sensitive, so changing only the letter case counts
			' as a change and raises the flag.
			If Not myDefaultSupportEmailAddress.Equals(Value) Then
				m_Changes = True
			End If
			myDefaultSupportEmailAddress = Value
		End Set
	End Property
	<System.ComponentModel.Browsable(False), _
	System.ComponentModel.Description("Selects if the application should use Kestrel or the new generic GenTL enumeration scheme."), _
	System.ComponentModel.Category("Support")> _
	<System.ComponentModel.DisplayName("Use Kestrel or GenTL enumeration scheme"), _
	System.ComponentModel.DefaultValue(False)> _
	Public Property Use_ELVIMEX_Enumeration() As Boolean
		Get
			Return myUse_ELVIMEX_Enumeration
		End Get
		Set (ByVal Value As Boolean)
			If myUse_ELVIMEX_Enumeration <> Value Then
				m_Changes = True
			End If
			myUse_ELVIMEX_Enumeration = Value
		End Set
	End Property
	<System.ComponentModel.Description("Default (true) is to display GenTL 1.3 Transport layer at top of tree and Device layer at bottom." & vbLf & "When set to true, tree displays the Device layer at the top of the tree."), _
	System.ComponentModel.DisplayName("Display the Remote device layer at the top of the tree (transport at the bottom)"), _
	System.ComponentModel.DefaultValue(True), _
	System.ComponentModel.Category("Look-and-feel")> _
	Public Property Display_GenTL_Layers_from_Device_to_Transport() As Boolean
		Get
			Return myDisplay_GenTL_Layers_from_Device_to_Transport
		End Get
		Set (ByVal Value As Boolean)
			If myDisplay_GenTL_Layers_from_Device_to_Transport <> Value Then
				m_Changes = True
			End If
			myDisplay_GenTL_Layers_from_Device_to_Transport = Value
		End Set
	End Property
	<System.ComponentModel.Description("Automatically probe for Camera Link devices at startup and by using search for camera popup menu."), _
	System.ComponentModel.Category("Camera Link Transport Layer"), _
	System.ComponentModel.DisplayName("Automatically probe for Camera Link devices at startup"), _
	System.ComponentModel.DefaultValue(True), _
	System.ComponentModel.Browsable(True)> _
	Public Property AutomaticallyProbeForCameraLink() As Boolean
		Get
			Return myAutomaticallyProbeForCameraLink
		End Get
		Set(ByVal Value As Boolean)
			If myAutomaticallyProbeForCameraLink <> Value Then
				m_Changes = True
			End If
			myAutomaticallyProbeForCameraLink = Value
		End Set
	End Property

	<System.ComponentModel.Description("Automatically Use Highest Baud rate for downloading camera XML file for Camera Link devices."), _
	System.ComponentModel.Category("Camera Link Transport Layer"), _
	System.ComponentModel.DisplayName("Use Highest Baud rate for XML download from camera"), _
	System.ComponentModel.DefaultValue(False), _
	System.ComponentModel.Browsable(True)> _
	Public Property AutomaticallyUseHighestBaudForCameraLink() As Boolean
		Get
			Return myAutomaticallyUseHighestBaudForCameraLink
		End Get
		Set(ByVal Value As Boolean)
			If myAutomaticallyUseHighestBaudForCameraLink <> Value Then
				m_Changes = True
			End If
			myAutomaticallyUseHighestBaudForCameraLink = Value
		End Set
	End Property	

	<System.ComponentModel.Browsable(True), _
	System.ComponentModel.Description("Show CameraLink Warning Dialog."), _
	System.ComponentModel.Category("Camera Link Transport Layer"), _
	System.ComponentModel.DisplayName("Show CameraLink Warning Dialog"), _
	System.ComponentModel.DefaultValue(True)> _
	Public Property ShowCameraLinkWarningDialog() As Boolean
		Get
			Return myShowCameraLinkWarningDialog
		End Get
		Set(ByVal Value As Boolean)
			If myShowCameraLinkWarningDialog <> Value Then
				m_Changes = True
			End If
			myShowCameraLinkWarningDialog = Value
		End Set
	End Property

	''' <summary>
	''' Marked XmlIgnore, so not part of the file. The setter never raises m_Changes. When Value is
	''' a different object, the current collection is cleared first. The stored collection is always
	''' what Value.Clone() returns, so Value must not be Nothing.
	''' </summary>
	<System.ComponentModel.Browsable(True)> _
	<System.ComponentModel.DisplayName("Available 32-bit Transport Layers")> _
	<System.Xml.Serialization.XmlIgnore()> _
	<System.ComponentModel.TypeConverterAttribute(GetType(TransportLayerCollectionConverter))> _
	<System.ComponentModel.Description("List of Available Transport 32-bit DLLs enumerated by the Factory.")> _
	<System.ComponentModel.Category("32-bit Factory Transport Layers")> _
	Public Property TransportLayerList32() As TransportLayerCollection
		Get
			Return myTransportEntryList32
		End Get
		Set(ByVal Value As TransportLayerCollection)
			'The ChangesFlag can not be set using this code instead the "Clear" and "Clone" MUST be used instead!
			If Not Value Is myTransportEntryList32 Then myTransportEntryList32.Clear()
			myTransportEntryList32 = Value.Clone()
		End Set
	End Property
	''' <summary>
	''' Same storage rules as the 32-bit list: no m_Changes, the old collection is cleared when the
	''' object differs, and the stored collection comes from Value.Clone().
	''' </summary>
	<System.Xml.Serialization.XmlIgnore()> _
	<System.ComponentModel.DisplayName("Available 64-bit Transport Layers")> _
	<System.ComponentModel.Browsable(True)> _
	<System.ComponentModel.TypeConverterAttribute(GetType(TransportLayerCollectionConverter))> _
	<System.ComponentModel.Description("List of Available Transport 64-bit DLLs enumerated by the Factory.")> _
	<System.ComponentModel.Category("64-bit Factory Transport Layers")> _
	Public Property TransportLayerList64() As TransportLayerCollection
		Get
			Return myTransportEntryList64
		End Get
		Set(ByVal Value As TransportLayerCollection)
			'The ChangesFlag can not be set using this code instead the "Clear" and "Clone" MUST be used instead!
			If Not Value Is myTransportEntryList64 Then myTransportEntryList64.Clear()
			myTransportEntryList64 = Value.Clone()
		End Set
	End Property
	''' <summary>
	''' Serialized. The setter compares with the &lt;&gt; operator, which LogSettings must define.
	''' It then keeps the given reference itself, whereas LoadSettings and the copy constructor
	''' store clones.
	''' </summary>
	<System.ComponentModel.Browsable(True)> _
	<System.ComponentModel.Category("Support")> _
	<System.ComponentModel.DisplayName("Logging Properties")> _
	<System.ComponentModel.Description("Logging Properties.")> _
	<System.ComponentModel.TypeConverterAttribute(GetType(LogSettingsConverter))> _
	Public Property LoggingProperties() As LogSettings
		Get
			Return myLoggingProperties
		End Get
		Set(ByVal Value As LogSettings)
			If myLoggingProperties <> Value Then
				m_Changes = True
			End If
			myLoggingProperties = Value
		End Set
	End Property
	''' <summary>
	''' Declared beside its property and not assigned in New(), so this initializer value is the
	''' default for a new instance. The copy constructor and LoadSettings still copy it.
	''' </summary>
	Private mySyncRemoteAndLocalDevices As Boolean = True
	<System.ComponentModel.Category("CXP Transport Layer")> _
	<System.ComponentModel.DefaultValue(True)> _
	<System.ComponentModel.DisplayName("Sync Remote And Local Devices")> _
	<System.ComponentModel.Description("Sync remote and local devices for width and height.")> _
	Public Property SyncRemoteAndLocalDevices() As Boolean
		Get
			Return mySyncRemoteAndLocalDevices
		End Get
		Set(ByVal Value As Boolean)
			If mySyncRemoteAndLocalDevices <> Value Then
				m_Changes = True
			End If
			mySyncRemoteAndLocalDevices = Value
		End Set
	End Property
	''' <summary>
	''' Initialized to 1 and not reassigned in New(). The property is hidden from the grid but still
	''' serialized.
	''' </summary>
	Private myUsbInstallationType As UInteger = 1
	<System.ComponentModel.Description("Driver Installation Type.")> _
	<System.ComponentModel.DefaultValue(1)> _
	<System.ComponentModel.Category("USB Transport Layer")> _
	<System.ComponentModel.DisplayName("Driver Installation Type")> _
	<System.ComponentModel.Browsable(False)> _
	Public Property UsbInstallationType() As UInteger
		Get
			Return myUsbInstallationType
		End Get
		Set(ByVal Value As UInteger)
			If myUsbInstallationType <> Value Then
				m_Changes = True
			End If
			myUsbInstallationType = Value
		End Set
	End Property
	''' <summary>
	''' Like the other fields declared beside their properties, its initializer is the only default;
	''' New() leaves it alone.
	''' </summary>
	Private myRefreshPropertyGridAfterEdit As Boolean = False
	<System.ComponentModel.Description("Refresh property grid after editing a value - may slow down grid updates.")> _
	<System.ComponentModel.DefaultValue(False)> _
	<System.ComponentModel.Category("Look-and-feel")> _
	<System.ComponentModel.DisplayName("Refresh Property Grid After Editing")> _
	Public Property RefreshPropertyGridAfterEdit() As Boolean
		Get
			Return myRefreshPropertyGridAfterEdit
		End Get
		Set(ByVal Value As Boolean)
			If myRefreshPropertyGridAfterEdit <> Value Then
				m_Changes = True
			End If
			myRefreshPropertyGridAfterEdit = Value
		End Set
	End Property
	''' <summary>
	''' Instance accessor for the Shared gOverrideDisplayPrecision. Setting it through any instance
	''' changes the value for all instances, but flags only the instance used.
	''' </summary>
	<System.ComponentModel.Description("Override TrackBar Floating-point display precision settings."), _
	System.ComponentModel.Category("Look-and-feel"), _
	System.ComponentModel.DisplayName("Override TrackBar Floating-point display precision settings"), _
	System.ComponentModel.DefaultValue(GetType(Boolean), "false")> _
	Public Property OverrideDisplayPrecision() As Boolean
		Get
			Return gOverrideDisplayPrecision
		End Get
		Set(ByVal Value As Boolean)
			If gOverrideDisplayPrecision <> Value Then
				m_Changes = True
			End If
			gOverrideDisplayPrecision = Value
		End Set
	End Property
	''' <summary>
	''' A relative path kept as text. This class neither resolves it nor checks that the directory
	''' exists.
	''' </summary>
	Private myPluginSearchPath As String = ".\plugins"
	<System.ComponentModel.Description("Search path for plugin DLLs."), _
	System.ComponentModel.Category("Plugins"), _
	System.ComponentModel.Editor(GetType(UIEditors.UIDirectoryNameEditor), GetType(System.Drawing.Design.UITypeEditor)), _
	System.ComponentModel.DisplayName("Search path for plugin DLLs"), _
	System.ComponentModel.DefaultValue(".\plugins")> _
	Public Property PluginSearchPath() As String
		Get
			Return myPluginSearchPath
		End Get
		Set(ByVal Value As String)
			' Visual Basic's string <> treats Nothing as equal to an empty string. Switching
			' between those two values therefore does not raise the flag.
			If myPluginSearchPath <> Value Then
				m_Changes = True
			End If
			myPluginSearchPath = Value
		End Set
	End Property
	<System.ComponentModel.DisplayName("Make the control tool appear on top of images"), _
	System.ComponentModel.Category("Look-and-feel"), _
	System.ComponentModel.DefaultValue(GetType(Boolean), "false"), _
	System.ComponentModel.Description("Make the control tool appear on top of acquisition image windows.")> _
	Public Property ControlToolIsTopMostWindow() As Boolean
		Get
			Return myControlToolIsTopMostWindow
		End Get
		Set(ByVal Value As Boolean)
			If myControlToolIsTopMostWindow <> Value Then
				m_Changes = True
			End If
			myControlToolIsTopMostWindow = Value
		End Set
	End Property
	<System.ComponentModel.DefaultValue(GetType(Boolean), "false"), _
	System.ComponentModel.DisplayName("Enable the plug-in button on the menu tab"), _
	System.ComponentModel.Description("Enable the plug-in button on the menu tab."), _
	System.ComponentModel.Category("Plugins")> _
	Public Property EnablePlugins() As Boolean
		Get
			Return myEnablePlugins
		End Get
		Set(ByVal Value As Boolean)
			If myEnablePlugins <> Value Then
				m_Changes = True
			End If
			myEnablePlugins = Value
		End Set
	End Property

	''' <summary>
	''' Serialized directly as an enum, with no Integer twin. Besides storing the format, the setter
	''' writes myDisplayTimestampAsMilliseconds directly: MSec gives True, while Ticks and PTP give
	''' False. That field write never raises m_Changes by itself; only a change of format does.
	''' </summary>
	<System.ComponentModel.Category("Look-and-feel"), _
	System.ComponentModel.DefaultValue(ETimestampDisplayFormat.Ticks), _
	System.ComponentModel.Description("Defines the display format for timestamps on the status bar."), _
	System.ComponentModel.DisplayName("Timestamp display format")> _
	Public Property TimestampDisplayFormat() As ETimestampDisplayFormat
		Get
			Return myETimestampDisplayFormat
		End Get
		Set(ByVal Value As ETimestampDisplayFormat)
			If myETimestampDisplayFormat <> Value Then
				m_Changes = True
			End If
			myETimestampDisplayFormat = Value
			If ETimestampDisplayFormat.MSec = myETimestampDisplayFormat Then
				myDisplayTimestampAsMilliseconds = True
			Else
				myDisplayTimestampAsMilliseconds = False
			End If
		End Set
	End Property

	''' <summary>
	''' Hidden from the grid but serialized, like UseFramegrabberPorts.
	''' </summary>
	<System.ComponentModel.Category("Camera Link Transport Layer"), _
	System.ComponentModel.DefaultValue(False), _
	System.ComponentModel.Description("When true the camera link transport layer will enumerate physical COM ports."), _
	System.ComponentModel.Browsable(False), _
	System.ComponentModel.DisplayName("Use physical COM ports for CL.")> _
	Public Property UseComPorts() As Boolean
		Get
			Return myUseComPorts
		End Get
		Set(ByVal Value As Boolean)
			If myUseComPorts <> Value Then
				m_Changes = True
			End If
			myUseComPorts = Value
		End Set
	End Property

	<System.ComponentModel.Description("UseFramegrabberPorts."), _
	System.ComponentModel.Browsable(False), _
	System.ComponentModel.Category("Camera Link Transport Layer"), _
	System.ComponentModel.DisplayName("Use framegrabber ports for CL."), _
	System.ComponentModel.DefaultValue(True)> _
	Public Property UseFramegrabberPorts() As Boolean
		Get
			Return myUseFgPorts
		End Get
		Set(ByVal Value As Boolean)
			If myUseFgPorts <> Value Then
				m_Changes = True
			End If
			myUseFgPorts = Value
		End Set
	End Property

	<System.ComponentModel.DisplayName("Enable Multi-Spectral Display."), _
	System.ComponentModel.Description("Enable Multi-Spectral Display."), _
	System.ComponentModel.DefaultValue(True), _
	System.ComponentModel.Browsable(True), _
	System.ComponentModel.Category("Video Display")> _
	Public Property EnableMultiSpectralDisplay() As Boolean
		Get
			Return myEnableMultiSpectralDisplay
		End Get
		Set(ByVal Value As Boolean)
			If myEnableMultiSpectralDisplay <> Value Then
				m_Changes = True
			End If
			myEnableMultiSpectralDisplay = Value
		End Set
	End Property

    ''' <summary>
    ''' New() assigns False to it again, and the copy constructor and LoadSettings copy it.
    ''' </summary>
    Private myEnableWireSharkMode As Boolean = False
    <System.ComponentModel.Category("Image Acquisition")> _
    <System.ComponentModel.DisplayName("Enable WireShark Mode?")> _
    <System.ComponentModel.DefaultValue(False)> _
    <System.ComponentModel.Browsable(False)> _
    <System.ComponentModel.Description("Enable WireShark Mode")> _
    Public Property EnableWireSharkMode() As Boolean
        Get
            Return myEnableWireSharkMode
        End Get
        Set(ByVal Value As Boolean)
            ' Stores without comparing and leaves m_Changes as it is, so a change made only here
            ' does not appear in Changes. SaveSettings still writes the value.
            myEnableWireSharkMode = Value
        End Set
    End Property

	''' <summary>
	''' XmlIgnore keeps the flag itself out of the file. Reading it does not clear it; the setter
	''' lets callers clear or force the flag directly.
	''' </summary>
	<System.ComponentModel.Browsable(False)> _
	<System.Xml.Serialization.XmlIgnore()> _
	Public Property Changes() As Boolean
		Get
			Return m_Changes
		End Get
		Set(ByVal Value As Boolean)
			m_Changes = Value
		End Set
	End Property
End Class
End Namespace
