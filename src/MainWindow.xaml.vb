' Main WPF window that sends a tile push notification over HTTP POST. On load it starts
' downloading the target channel URI as text, and fills the list box with image paths read from
' ImageInfo.xml. Picking an item stores the bare file name. The button click builds the
' notification XML from the chosen image and three text boxes, then posts it to the downloaded
' URI. Sending depends on the download having finished without error and on an item having been
' picked.
Imports System.Net
Imports System.Text
Imports System.IO
Imports System.Xml.Linq
Imports System.Windows

Public Class MainWindow

    ''' <summary>
    ''' File name without the "Image/" prefix, set on selection and sent as the tile background.
    ''' </summary>
    Private ImageName As String = String.Empty
    ''' <summary>
    ''' Stays empty until the channel download succeeds; the send button does nothing while it is
    ''' empty.
    ''' </summary>
    Private getUri As String = String.Empty

    Private Sub MainWindow_Loaded(sender As Object, e As RoutedEventArgs) Handles Me.Loaded

        'ChannelURIテキストファイルの中身を取得（ダウンロード）する
        Dim webClient As New WebClient
        ' The handler is attached before the download starts, so the completion event cannot be
        ' missed.
        AddHandler webClient.DownloadStringCompleted, AddressOf DownloadStringCompleted
        webClient.DownloadStringAsync(New Uri(ConfigurationManager.AppSettings("ChannelUriFile"), UriKind.Absolute))

        '画像ファイルのパスを取得する
        Dim xmlDoc As XElement = XElement.Load("ImageInfo.xml")

        Dim imageInfoList As New List(Of ImageInfo)
        ' Descendants matches 画像名 elements at any depth, in document order.
        For Each imageNames In (From images In xmlDoc.Descendants("画像名") Select images)
            imageInfoList.Add(New ImageInfo With {.画像名 = "Image/" & imageNames.Value})
        Next

        ListBox1.ItemsSource = imageInfoList

    End Sub

    Private Sub DownloadStringCompleted(ByVal resultSender As Object, ByVal resultArgs As System.Net.DownloadStringCompletedEventArgs)
        ' On failure getUri keeps its empty value, so later clicks send nothing.
        If resultArgs.Error IsNot Nothing Then
            MessageBox.Show("Channelファイルが見つかりません")
        Else
            getUri = resultArgs.Result
        End If
    End Sub

    Private Sub ListBox1_SelectionChanged(sender As Object, e As System.Windows.Controls.SelectionChangedEventArgs) Handles ListBox1.SelectionChanged

        Dim imagePath As String = DirectCast(ListBox1.SelectedItem, ImageInfo).画像名
        ' Drops the six-character "Image/" prefix added on load, e.g. "Image/a.png" (11 chars)
        ' keeps the right 5, giving "a.png".
        ImageName = Right(imagePath, Len(imagePath) - 6)

    End Sub

    Private Sub Button1_Click(sender As Object, e As RoutedEventArgs) Handles Button1.Click

        Try
            If getUri <> String.Empty Then
                Dim request = CType(WebRequest.Create(getUri), HttpWebRequest)
                request.Method = "POST"

                If ImageName = String.Empty Then
                    MessageBox.Show("画像を選択してください。")
                    Return
                End If

                Dim getCount As String = Me.countTextBox.Text
                Dim getTitle As String = Me.titleTextBox.Text
                Dim getBackContent As String = Me.backContentTextBox.Text

                Dim doc = New XDocument(New XDeclaration("1.0", "utf-8", Nothing), Nothing)
                ' The xmlns attribute binds the prefix "wp" to the WPNotification namespace used
                ' by every element.
                doc.Add(New XElement(XName.Get("Notification", "WPNotification"), New XAttribute(XName.Get("wp", "http://www.w3.org/2000/xmlns/"), "WPNotification"), New XElement(XName.Get("Tile", "WPNotification"), New XElement(XName.Get("BackgroundImage", "WPNotification"), ImageName), New XElement(XName.Get("Count", "WPNotification"), getCount), New XElement(XName.Get("Title", "WPNotification"), getTitle), New XElement(XName.Get("BackContent", "WPNotification"), getBackContent))))
                ' Re-parsing yields an element, so the bytes sent hold the root element without
                ' the XML declaration.
                Dim document = XElement.Parse(doc.ToString)
                Dim data = UTF8Encoding.UTF8.GetBytes(document.ToString)

                With request
                    ' ContentLength must equal the byte count written below, or the request fails.
                    .ContentLength = data.Length
                    .ContentType = "text/xml"
                    .Headers.Add("X-WindowsPhone-Target", "token")
                    .Headers.Add("X-NotificationClass", "1")
                End With

                Dim sendDataStream As Stream = request.GetRequestStream()
                sendDataStream.Write(data, 0, data.Length)
                sendDataStream.Close()

                ' Reading the response releases the connection; an error status raises a WebException.
                request.GetResponse().Close()
            End If

        Catch ex As Exception
            ' Any failure, including an error HTTP status from GetResponse, ends here with only a
            ' message box.
            MessageBox.Show(ex.Message)
        End Try

    End Sub
End Class
