' Renders a TV series catalogue page from /config/tvseries.xml. Page_Load loads the document and
' caches the TvMediaLib element and its media count. writeBlocks and getCat read that cached
' state, so Page_Load must run first. writeBlocks writes one card per media entry, in rows of
' three, and getCat writes filter list items from the common element.
Imports System.Web
Imports System.Web.UI
Imports System.Web.UI.WebControls
Imports System.Xml

Public Class tv_Default
    Inherits System.Web.UI.Page

    Private mediaCount As Integer
    Private tvFile As New XmlDocument
    Private eleMedia As XmlElement
    Private writeString As String
    ''' <summary>
    ''' Counts the cards in the currently open row; at 0 a new row div is opened.
    ''' </summary>
    Private nowRun As Integer

    Protected Sub Page_Load(sender As Object, e As EventArgs) Handles Me.Load
        tvFile.Load(Page.MapPath("/config/tvseries.xml"))
        eleMedia = CType(tvFile.SelectSingleNode("TvMediaLib"), XmlElement)
        mediaCount = eleMedia.SelectNodes("media").Count

    End Sub

    Private Function getSeriesInfo(id As Integer, keyName As String) As String
        ' Picks the media entry by zero-based position, so id runs from 0 to mediaCount - 1.
        Return eleMedia.SelectNodes("media").Item(id).SelectSingleNode("info").SelectSingleNode(keyName).InnerText
    End Function

    Protected Sub writeBlocks()
        writeString = ""
        For i As Integer = 0 To mediaCount - 1
            If nowRun = 0 Then
                writeString &= "<div class=""row"">"
            End If
            nowRun += 1
            writeString &= "<div class=""col-md-4 project-item mix " & getSeriesInfo(i, "tag") & """>" & vbCrLf
            writeString &= "<div class=""project-thumb"">" & vbCrLf
            writeString &= "<a href=""l/?id=" & i & """ target=""_blank""><img src=""../res/" & getSeriesInfo(i, "cover") & """ alt=""""></a>" & vbCrLf
            writeString &= "</div>" & vbCrLf
            writeString &= "<div class=""box-content project-detail"">" & vbCrLf
            writeString &= "<h2>" & getSeriesInfo(i, "title") & "</h2>" & vbCrLf
            writeString &= "</div></div>" & vbCrLf
            If nowRun = 3 Then
                writeString &= "</div>"
                nowRun = 0
            End If
        Next
        ' Closes a partial last row. With 5 entries, nowRun ends at 2 and 5 Mod 3 = 2 adds the
        ' closing div.
        If mediaCount Mod 3 <> 0 Then
            writeString &= "</div>"
        End If
        Response.Write(writeString)
    End Sub

    Protected Sub getCat()
        For i As Integer = 0 To eleMedia.SelectSingleNode("common").SelectNodes("tagd").Count - 1
            ' The i-th tagd gives data-filter and the i-th tags gives the label, so tags needs at
            ' least as many entries as tagd.
            writeString = "<li class=""filter"" data-filter=""" & eleMedia.SelectSingleNode("common").SelectNodes("tagd").Item(i).InnerText & """><span>" & eleMedia.SelectSingleNode("common").SelectNodes("tags").Item(i).InnerText & "</span></li>"
            Response.Write(writeString)
        Next
    End Sub
End Class
