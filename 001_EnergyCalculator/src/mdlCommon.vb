' Provides program-wide shared state: module-level fields and list properties that any form can
' read or replace. It also sends plain-text mail through SmtpClient and checks connectivity with a
' ping. Because Module members are shared, each list property hands every caller the same List
' instance until a setter swaps it out. The mail helpers and the ping read the host and port
' fields when they run, so changes to those fields must come before the call.
Imports System.Data.Sql
Imports System.Data.SqlClient

Public Module mdlCommon

    Public IsFirstRecSet As Boolean = False

    ''' <summary>
    ''' Created once, when the module is first accessed, and shared by every caller; nothing in this
    ''' module reassigns it.
    ''' </summary>
    Public objProjectDetails As New ProjectInfo.clsProjectDetails
    ''' <summary>
    ''' Declared with upper bound 40, so it holds 41 Integers at indexes 0 through 40, all starting
    ''' at 0; a loop over it runs To 40, or To BinHours.Length - 1.
    ''' </summary>
    Public BinHours(40) As Integer

#Region "Network settings"
    ''' <summary>
    ''' Mail and connectivity endpoints: settings that keep the given hosts and ports by default.
    ''' </summary>
    Public ExternalSmtpHost As String = "helpme.smtp.com"
    ''' <summary>
    ''' These are Public fields, not constants, so other code can redirect the mail helpers and
    ''' IsConnected at run time.
    ''' </summary>
    Public ExternalSmtpPort As Integer = 80
    Public VelledexSmtpHost As String = "203.0.113.25"
    Public VelledexSmtpPort As Integer = 25
    Public PingHost As String = "network-check.example"
#End Region

#Region "Moved from MDL Module"
    Private mdlCompressorsList As New List(Of clsCompressorsList)
    ''' <summary>
    ''' Every list property below follows one rule: the getter returns the stored instance itself,
    ''' so an Add or Remove by one caller is seen by all others. The setter replaces the instance,
    ''' so references taken earlier keep pointing at the old list. Assigning Nothing is stored as
    ''' given, after which the getter returns Nothing.
    ''' </summary>
    Public Property CompressorsList() As List(Of clsCompressorsList)
		Get
			Return mdlCompressorsList
		End Get
		Set(ByVal value As List(Of clsCompressorsList))
            mdlCompressorsList = value
		End Set
	End Property

    Private mdlCompressorsList_CapacityStep As New List(Of clsCompressorsList_CapacityStep)
    Public Property CompressorsList_CapacityStep() As List(Of clsCompressorsList_CapacityStep)
		Get
            Return mdlCompressorsList_CapacityStep
		End Get
		Set(ByVal value As List(Of clsCompressorsList_CapacityStep))
            mdlCompressorsList_CapacityStep = value
		End Set
	End Property

    Private mdlCompressorsList_AEER_ContextMenu As New List(Of clsCompressorsList_AEER_ContextMenu)
    Public Property CompressorsList_AEER_ContextMenu() As List(Of clsCompressorsList_AEER_ContextMenu)
		Get
			Return mdlCompressorsList_AEER_ContextMenu
		End Get
		Set(ByVal value As List(Of clsCompressorsList_AEER_ContextMenu))
            mdlCompressorsList_AEER_ContextMenu = value
		End Set
	End Property

    Private mdlCompressorsList_MechSubcooling As New List(Of clsCompressorsList_MechanicalSubcooling)
    Public Property CompressorsList_MechanicalSubcooling() As List(Of clsCompressorsList_MechanicalSubcooling)
		Get
            Return mdlCompressorsList_MechSubcooling
		End Get
		Set(ByVal value As List(Of clsCompressorsList_MechanicalSubcooling))
            mdlCompressorsList_MechSubcooling = value
		End Set
	End Property

    Private mdlAnnualOperatingCost As New List(Of clsAnnualOperatingCost)
    Public Property AnnualOperatingCost() As List(Of clsAnnualOperatingCost)
		Get
            Return mdlAnnualOperatingCost
		End Get
		Set(ByVal value As List(Of clsAnnualOperatingCost))
            mdlAnnualOperatingCost = value
		End Set
	End Property

    Private mdlSinglePointPerf As New List(Of clsSinglePointPerf)
    Public Property SinglePointPerf() As List(Of clsSinglePointPerf)
		Get
            Return mdlSinglePointPerf
		End Get
		Set(ByVal value As List(Of clsSinglePointPerf))
            mdlSinglePointPerf = value
		End Set
	End Property
    ''' <summary>
    ''' Holds clsSeldalixSystemReport instances; like the other lists it starts empty, not Nothing.
    ''' </summary>
    Private mdlSeldalixSystemReport As New List(Of clsSeldalixSystemReport)
    Public Property SeldalixSystemReport() As List(Of clsSeldalixSystemReport)
		Get
            Return mdlSeldalixSystemReport
		End Get
		Set(ByVal value As List(Of clsSeldalixSystemReport))
            mdlSeldalixSystemReport = value
		End Set
	End Property

    Private mdlAEERIsFromGrid As Boolean = False
    ''' <summary>
    ''' A shared flag that starts False; an assignment from any form is seen by every later reader.
    ''' </summary>
    Public Property AEERIsFromGrid() As Boolean
		Get
            Return mdlAEERIsFromGrid
		End Get
		Set(ByVal value As Boolean)
            mdlAEERIsFromGrid = value
		End Set
	End Property


    Private mdlSinglePointSystemReport As New List(Of clsSinglePointSystemReport)
    Public Property SinglePointSystemReport() As List(Of clsSinglePointSystemReport)
		Get
            Return mdlSinglePointSystemReport
		End Get
		Set(ByVal value As List(Of clsSinglePointSystemReport))
            mdlSinglePointSystemReport = value
		End Set
	End Property

	' Moved from frmBoxDesign (available for other forms)
    Private mdlBoxDesign As New List(Of clsBoxDesign)
    Public Property BoxDesign() As List(Of clsBoxDesign)
		Get
            Return mdlBoxDesign
		End Get
		Set(ByVal value As List(Of clsBoxDesign))
			mdlBoxDesign = value
		End Set
	End Property
	' Moved from frmRefrigerationLoad (available for other forms)
    Private mdlRefrigerationLoad As New List(Of clsRefrigerationLoad)
    Public Property RefrigerationLoad() As List(Of clsRefrigerationLoad)
		Get
            Return mdlRefrigerationLoad
		End Get
		Set(ByVal value As List(Of clsRefrigerationLoad))
            mdlRefrigerationLoad = value
		End Set
	End Property

	' For future compressors
    Private mdlNonValrerixCompList As New List(Of clsNonValrerixCompressorList)
    Public Property NonValrerixCompList() As List(Of clsNonValrerixCompressorList)
		Get
            Return mdlNonValrerixCompList
		End Get
		Set(ByVal value As List(Of clsNonValrerixCompressorList))
            mdlNonValrerixCompList = value
		End Set
    End Property

#End Region

    ''' <summary>
    ''' In a Module, Sub New runs once, before the first member is used, so it sets en-US only on
    ''' the thread that makes that first access; other threads keep their own culture. Exceptions
    ''' are caught and dropped, leaving that thread's culture unchanged.
    ''' </summary>
    Sub New()
        Try
            Threading.Thread.CurrentThread.CurrentCulture = System.Globalization.CultureInfo.CreateSpecificCulture("en-US")
        Catch ex As Exception
            Dim strException As String = ""
        End Try
    End Sub

    ''' <summary>
    ''' Returns True only when Send returns without throwing. The result is set to False first, so
    ''' both catch paths end with False, the SmtpException path by relying on that earlier
    ''' assignment. Failures are reported in modal message boxes, two of them for non-SMTP errors,
    ''' so the user has already been told by the time the caller sees False.
    ''' </summary>
    Public Function SendMailUsingExternalNetwork(ByVal FromAddress As String, ByVal ToReceipient As String, ByVal MailSubject As String, ByVal MailBody As String) As Boolean
        Try
            SendMailUsingExternalNetwork = False
            ' The nested Using blocks dispose the message and the client whether Send succeeds or
            ' throws.
            Using objMessage As New System.Net.Mail.MailMessage(FromAddress, ToReceipient) 'From, to)
            objMessage.Subject = MailSubject
            objMessage.Body = MailBody
            objMessage.IsBodyHtml = False
            Using smtpClient As New Net.Mail.SmtpClient()
            smtpClient.UseDefaultCredentials = False
            smtpClient.Credentials = New System.Net.NetworkCredential("<SMTP_USERNAME>", "<SMTP_PASSWORD>")
            smtpClient.DeliveryMethod = Net.Mail.SmtpDeliveryMethod.Network
            smtpClient.Host = ExternalSmtpHost
            smtpClient.Port = ExternalSmtpPort
            ' Asks SmtpClient to secure the connection before the message is sent.
            smtpClient.EnableSsl = True
            smtpClient.Send(objMessage)
            End Using
            End Using
            SendMailUsingExternalNetwork = True
        Catch ObjSmtpException As System.Net.Mail.SmtpException
            MsgBox(ObjSmtpException.Message.ToString)
        Catch ex As Exception
            Dim strException As String = ex.Message.ToString
            MsgBox(strException)
            SendMailUsingExternalNetwork = False
            MsgBox("Unable to Send E-Mail!" & vbNewLine & "Please contact Helpdesk.")
        End Try
    End Function

    ''' <summary>
    ''' Same steps as the method above. The host and port differ (port 25 here, port 80 there), and
    ''' this one sends without TLS.
    ''' </summary>
    Public Function SendMailUsingVelledexNetwork(ByVal FromAddress As String, ByVal ToReceipient As String, ByVal MailSubject As String, ByVal MailBody As String) As Boolean
        Try
            SendMailUsingVelledexNetwork = False
            Using objMessage As New System.Net.Mail.MailMessage(FromAddress, ToReceipient) 'From, to)
            objMessage.Subject = MailSubject
            objMessage.Body = MailBody
            objMessage.IsBodyHtml = False
            Using smtpClient As New Net.Mail.SmtpClient()
            smtpClient.UseDefaultCredentials = False
            smtpClient.Credentials = New System.Net.NetworkCredential("<SMTP_USERNAME>", "<SMTP_PASSWORD>")
            smtpClient.DeliveryMethod = Net.Mail.SmtpDeliveryMethod.Network
            smtpClient.Host = VelledexSmtpHost
            smtpClient.Port = VelledexSmtpPort
            smtpClient.Send(objMessage)
            End Using
            End Using
            SendMailUsingVelledexNetwork = True
        Catch ObjSmtpException As System.Net.Mail.SmtpException
            MsgBox(ObjSmtpException.Message.ToString)
        Catch ex As Exception
            Dim strException As String = ex.Message.ToString
            MsgBox(strException)
            SendMailUsingVelledexNetwork = False
            MsgBox("Unable to Send E-Mail!" & vbNewLine & "Please contact Helpdesk.")
        End Try
    End Function

    ''' <summary>
    ''' Returns the Boolean from My.Computer.Network.Ping for PingHost as it stands at call time;
    ''' with no Try here, any exception Ping throws reaches the caller instead of turning into
    ''' False.
    ''' </summary>
    Public Function IsConnected() As Boolean
        Return My.Computer.Network.Ping(PingHost)
    End Function

End Module
