''' <summary>
''' Declares the program's shared global state and the record types it is built from: paths, menu
''' state, configuration, the requested trip, parsed timetable data and per-provider parsing
''' settings. Every member is public module-level data, so any code can read or overwrite it, and
''' nothing here enforces when it is filled. The template routines read Config, ErstellterFahrplan
''' and FahrPlan, so those must be populated before a timetable is rendered. Structures are value
''' types, so assigning one copies its fields, but array fields inside them still refer to the same
''' array.
''' </summary>
Module StructureVars
	Public AppPath As String
	Public Version As String = "0.9.8"

	Public imgThumbButtonCheck As Image
	Public imgThumbButtonBack As Image
	Public imgThumbButtonDown As Image

	Public imgMenuButtonFahrplanErstellen As Image
	Public imgMenuButtonEinstellungen As Image
	Public imgMenuButtonFavoriten As Image
	Public imgMenuButtonHelp As Image
	Public imgMenuButtonExit As Image
	Public imgMenuButtonUp As Image
	Public imgMenuButtonDown As Image

	Public CurrentMenu As MenuTree
	Public LastMenu As MenuTree

	Public RawHTML As String
	''' <summary>
	''' Indexed 0 to 16 by 0 to 32. As the template code reads it, FahrPlan(0,
	''' 0).FahrPlanOverView.AnzahlFahrten is the number of connections, FahrPlan(x, 0) holds
	''' connection x's overview and leg count, and FahrPlan(x, y) for y from 1 holds leg y. More
	''' than 16 connections or 32 legs would index past the array and throw
	''' IndexOutOfRangeException, although the Byte counts allow up to 255.
	''' </summary>
	Public FahrPlan(16, 32) As FahrPlanDaten
	Public Analysis As FahrPlanProvider
	Public ErstellterFahrplan As WunschFahrPlan
	Public TemplateVars As Template
	Public Config As Configuration

	Public QuickList As QuickListStr
	Public TempDate As Datum

	Public FavoriteFilePath As FilePaths
	Public TemplateNames(256) As String

	Enum MenuTree
	Back = -10
	MainMenu = 0
	FahrPlanErstellenOrt = 10
	FahrPlanErstellenZeit = 11
	FahrPlanErstellenErweitert = 12
	FahrPlanAnzeigen = 13
	Favoriten = 20
	Einstellungen = 30
    Debug = 40
	Hilfe = 50
		SelectFile = 90
	End Enum
	Enum ReplaceDirection
	NormalToByte
	ByteToNormal
	End Enum 
	Enum LineRestrictions
	Alle = 400
	KeinICE = 401
	VerbundsLinien = 403
	End Enum
	 
	''' <summary>
	''' The four provider structures have identical fields, each pairing a server configuration with
	''' Starter/Ender string pairs in AnalyseHTML and their integer counterparts in Len.
	''' </summary>
	Structure FahrPlanProvider

	Dim OriginalVRR As OriginalVRR
	Dim GlobalVRR As GlobalVRR
	Dim MVV As MVV
	Dim DeutscheBahn As DeutscheBahn
	End Structure

	Structure OriginalVRR
		Dim ServerConfig As ServerConfig
	Dim AnalyseHTML As AnalyseHTML
	Dim Len As GiveLen
	End Structure
	 
	Structure GlobalVRR
		Dim ServerConfig As ServerConfig
	Dim AnalyseHTML As AnalyseHTML
	Dim Len As GiveLen
	End Structure

	Structure MVV
		Dim ServerConfig As ServerConfig
	Dim AnalyseHTML As AnalyseHTML
	Dim Len As GiveLen
	End Structure

	Structure DeutscheBahn
		Dim ServerConfig As ServerConfig
	Dim AnalyseHTML As AnalyseHTML
	Dim Len As GiveLen
	End Structure

	Structure AnalyseHTML
	Dim AnalyseTripOverview As AnalyseTripOverview
	Dim AnalyseTrip As AnalyseTrip
	End Structure

	Structure AnalyseTripOverview
		Dim GesamtTrennung As AnalyseStartEnd
		Dim GruppenTrennung As AnalyseStartEnd
	Dim Datum As AnalyseStartEnd
	Dim StartZeit As AnalyseStartEnd
	Dim EndZeit As AnalyseStartEnd
	Dim FahrtDauer As AnalyseStartEnd
	Dim Umstiege As AnalyseStartEnd
	End Structure

	''' <summary>
	''' Mirrors AnalyseTripOverview field for field, with an Integer pair in place of each string
	''' pair; AnalyseTripLen does the same for AnalyseTrip.
	''' </summary>
	Structure AnalyseTripOverviewLen
		Dim GesamtTrennung As AnalyseStartEndLen
		Dim GruppenTrennung As AnalyseStartEndLen
	Dim Datum As AnalyseStartEndLen
	Dim StartZeit As AnalyseStartEndLen
	Dim EndZeit As AnalyseStartEndLen
	Dim FahrtDauer As AnalyseStartEndLen
	Dim Umstiege As AnalyseStartEndLen
	End Structure

	Structure AnalyseTrip
		Dim GesamtTrennung As AnalyseStartEnd
		Dim GruppenTrennung As AnalyseStartEnd
	Dim StartZeit As AnalyseStartEnd
	Dim StartDatum As AnalyseStartEnd
	Dim StartPunkt As AnalyseStartEnd
	Dim StartGleis As AnalyseStartEnd
	Dim FahrZeugTyp As AnalyseStartEnd
	Dim EndZeit As AnalyseStartEnd
	Dim EndDatum As AnalyseStartEnd
	Dim EndPunkt As AnalyseStartEnd
	Dim EndGleis As AnalyseStartEnd
	Dim TripPreCount As AnalyseStartEnd
	End Structure

	Structure AnalyseTripLen
		Dim GesamtTrennung As AnalyseStartEndLen
		Dim GruppenTrennung As AnalyseStartEndLen
	Dim StartZeit As AnalyseStartEndLen
	Dim StartDatum As AnalyseStartEndLen
	Dim StartPunkt As AnalyseStartEndLen
	Dim StartGleis As AnalyseStartEndLen
	Dim FahrZeugTyp As AnalyseStartEndLen
	Dim EndZeit As AnalyseStartEndLen
	Dim EndDatum As AnalyseStartEndLen
	Dim EndPunkt As AnalyseStartEndLen
	Dim EndGleis As AnalyseStartEndLen
	Dim TripPreCount As AnalyseStartEndLen
	End Structure

	Structure AnalyseStartEnd
		Dim Starter As String
	Dim Ender As String
	End Structure

	Structure AnalyseStartEndLen
		Dim Starter As Integer
	Dim Ender As Integer
	End Structure

	Structure GiveLen
		Dim AnalyseTripOverviewLen As AnalyseTripOverviewLen
	Dim AnalyseTripLen As AnalyseTripLen
	End Structure
	 
	''' <summary>
	''' Its field names match placeholder tags that CompileTemplate substitutes, such as SpecialBus
	''' and [&lt;SpecialBus&gt;], but CompileTemplate uses literal tag strings and does not read
	''' this structure.
	''' </summary>
	Structure Template
	Dim TripConfig As TemplateTripConfig
	Dim Overview As TemplateOverview
	Dim Trips As TemplateTrips
	End Structure

	Structure TemplateTripConfig
	Dim StartCity As String
	Dim StartPoint As String
	Dim FinishCity As String
	Dim FinishPoint As String
	Dim AbfahrtOrAnkunft As String
	Dim UhrZeit As String
	Dim Datum As String
	End Structure

	Structure TemplateOverview
		Dim StartEnd As AnalyseStartEnd
	Dim GroupStartDate As String
	Dim GroupStartTime As String
	Dim GroupFinishTime As String
	Dim GroupTripTime As String
	Dim GroupChanges As String
	Dim GroupNumber As String
	End Structure

	Structure TemplateTrips
		Dim SpecialTrips As TemplateSpecialTrips
	Dim TripNumber As String
	Dim StartEnd As AnalyseStartEnd
	End Structure

	Structure TemplateSpecialTrips
		Dim StartEnd As AnalyseStartEnd
	Dim SpecialNumber As String
	Dim SpecialStartTime As String
	Dim SpecialStartStop As String
	Dim SpecialBus As String
	Dim SpecialFinishTime As String
	Dim SpecialFinishStop As String
	End Structure 
	 
	''' <summary>
	''' TemplateFile is the file CompileTemplate loads, and TemplatePath is joined to image names
	''' with a backslash, so a value already ending in one produces a doubled separator.
	''' </summary>
	Structure Configuration
		Dim FahrPlanErstellen As FahrPlanErstellenConfig
	Dim Provider As String
	Dim OldFahrPlanNode As String
	Dim TemplateName As String
	Dim TemplatePath As String
	Dim TemplateFile As String
	Dim NeedProxy As String
	Dim ProxyURL As String
	Dim ProxyPort As String
	Dim ProxyUser As String
	Dim ProxyPass As String
	End Structure
	 
	Structure FahrPlanErstellenConfig
		Dim Standard As FahrPlanStandard
	Dim ConfigKeepSave As ConfigKeepSave
	Dim LastStartOrt As String
	Dim LastEndOrt As String
	Dim LastStartHalteStelle As String
	Dim LastEndHalteStelle As String
		Dim AbfahrtOrAnkunft As String
	End Structure
	Structure FahrPlanStandard
		Dim StartOrt As String
	Dim EndOrt As String
	Dim StartHalteStelle As String
	Dim EndHalteStelle As String
	End Structure
	Structure ConfigKeepSave
		Dim LastStartOrt As String
	Dim LastEndOrt As String
	Dim LastStartHalteStelle As String
	Dim LastEndHalteStelle As String
	End Structure
	Structure ServerConfig
		Dim ServerAdress As String
	Dim Port As String
	Dim WebSite As String
	End Structure

	Structure FahrPlanDaten
		Dim FahrPlanOverView As FahrPlanOverView
	Dim FahrplanMain As FahrPlanMain
	End Structure

	''' <summary>
	''' These strings may carry HTML markup: CompileTemplate inserts them as they are, while
	''' CompileTree strips tags with FixHTML before showing them.
	''' </summary>
	Structure FahrPlanOverView
		Dim Datum As String
	Dim StartZeit As String
	Dim EndZeit As String
	Dim FahrtDauer As String
	Dim Umstiege As String
	''' <summary>
	''' Only the copy in FahrPlan(0, 0) is read, as the number of connections.
	''' </summary>
	Dim AnzahlFahrten As Byte
	End Structure

	Structure FahrPlanMain
		Dim StartZeit As String
	Dim EndZeit As String
	Dim StartPunkt As String
	Dim EndPunkt As String
	Dim FahrZeugTyp As String
	''' <summary>
	''' Read from FahrPlan(x, 0) as the number of legs of connection x.
	''' </summary>
	Dim AnzahlTrips As Byte
	End Structure

	''' <summary>
	''' Each array has a separate Byte count, which cannot exceed 255 and is not tied to the array's
	''' actual length.
	''' </summary>
	Structure QuickListStr
		Dim Staedte() As String
		Dim StaedteAnzahl As Byte
		Dim HalteStellen() As String
		Dim HalteStellenAnzahl As Byte
	End Structure

	Structure FilePaths
		Dim HTMLPath As String
		Dim HTMLFileName As String
		Dim RawPath As String
		Dim RawFileName As String
		Dim LoadFilePath As String
		Dim Which As String
	End Structure

	''' <summary>
	''' CompileTemplate joins these as Tag.Monat.Jahr without padding, so any leading zeros must
	''' already be in the stored strings.
	''' </summary>
	Structure Datum
		Dim Tag As String
		Dim Monat As String
		Dim Jahr As String
	End Structure
	 
	''' <summary>
	''' CompileTemplate treats AbfahrtOrAnkunft "arr" as arrival and any other value, empty
	''' included, as departure.
	''' </summary>
	Structure WunschFahrPlan
	Dim StartOrt As String
	Dim StartHalteStelle As String
	Dim EndOrt As String
	Dim EndHalteStelle As String
	Dim UhrZeit As UhrZeit
	Dim Datum As Datum
	Dim AbfahrtOrAnkunft As String
		Dim Umstiege As String
	Dim LinienArt As LineRestrictions
	End Structure
	 
	Structure UhrZeit
		Dim Stunden As String
	Dim Minuten As String
	End Structure
End Module
