' Reports which remote services the client can reach. On load it sends a GET to each address read
' from the application settings and adds one Connected or Not Connected line per address to the
' list box, in list order. In production configuration it also probes one fixed extra website. The
' client data passed in is used only to read that configuration mode.
Imports PlusClientData
Imports System.Net
Imports System.Configuration

Public Class fOfflineForm

    Private ReadOnly m_oClientData As IClientData

    ''' <summary>
    ''' Each pair holds an address from the application settings as Key and the label shown in the
    ''' list as Value.
    ''' </summary>
    Dim websiteURLs As New List(Of KeyValuePair(Of String, String)) From
        {New KeyValuePair(Of String, String)(ConfigurationManager.AppSettings("WebsiteURL"), "V2 Plus Website"),
         New KeyValuePair(Of String, String)(ConfigurationManager.AppSettings("WebServicesURL"), "Core WebServices"),
         New KeyValuePair(Of String, String)(ConfigurationManager.AppSettings("GARNORENWebServicesURL"), "GARNOREN WebServices")}

    Public Sub New(ByVal oClientData As IClientData)

        ' This call is required by the designer.
        InitializeComponent()

        m_oClientData = oClientData

        ' Add any initialization after the InitializeComponent() call.
    End Sub

    Private Sub OfflineForm_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load

        For Each website In websiteURLs

            ' Check for addtional websites (v2 and v3)
            Dim oRequest As HttpWebRequest = DirectCast(WebRequest.Create(website.Key), HttpWebRequest)

            ' Redirects are not followed, so the reply judged is the one from the configured
            ' address itself.
            oRequest.AllowAutoRedirect = False
            oRequest.Method = "GET"

            Try
                Dim oResponse As WebResponse = oRequest.GetResponse()

                ListBoxStatus.Items.Add(String.Format("{0} - Connected", website.Value))
                oResponse.Close()
            Catch oEx As WebException
                ' Any WebException counts as Not Connected, whether the host was unreachable or
                ' returned an error status, and the request is not retried.
                ListBoxStatus.Items.Add(String.Format("{0} - Not Connected", website.Value))
            End Try
         Next

        'Only check for production environment (don't check for v3 test)
        If m_oClientData.m_oAppConfig.isConfigModeProd() Then
            ' This extra probe runs only when isConfigModeProd returns true, and its result is
            ' reported under a fixed label.
            Dim oRequestV3 As HttpWebRequest = DirectCast(WebRequest.Create("https://v3.webportal.example"), HttpWebRequest)

            oRequestV3.AllowAutoRedirect = False
            oRequestV3.Method = "GET"

            Try
                Dim oResponse As WebResponse = oRequestV3.GetResponse()

                ListBoxStatus.Items.Add("V3 Plus Website- Connected")

                oResponse.Close()
            Catch oEx As WebException
                ListBoxStatus.Items.Add("V3 Plus Website - Not Connected")
            End Try
        End If

    End Sub

End Class
