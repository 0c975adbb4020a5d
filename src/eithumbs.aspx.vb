Imports System.Drawing
Imports System.Drawing.Drawing2D


Partial Class eithumbs
	Inherits System.Web.UI.Page

	''' <summary>
	''' With no eiimgtmbheight value the full image is shown in the page; otherwise a JPEG thumbnail
	''' fitting an eiheight square is written to the response.
	''' </summary>
	Protected Sub Page_PreLoad(ByVal sender As Object, ByVal e As EventArgs) Handles Me.PreLoad
		On Error Resume Next

		' A missing or empty eiimg ends the response before any output.
		If Request.QueryString("eiimg") Is Nothing Then
			Response.End()
		End If

		If Request.QueryString("eiimg") = "" Then
			Response.End()
		End If

		Dim eiimg As String = Request.QueryString("eiimg")

		Dim Callb As System.Drawing.Image.GetThumbnailImageAbort
		Dim eiheight As Short = 800

		If Not Request.QueryString("eiimgtmbheight") Is Nothing Then
			If Not Request.QueryString("eiimgtmbheight") = "" Then
				' The value lrg adds a button and then still falls through to a thumbnail of the
				' default 800.
				If Request.QueryString("eiimgtmbheight") = "lrg" Then
					addlargeimagebutton(eiimg)
				Else
					' A non-numeric value raises a conversion error; under On Error Resume Next
					' eiheight stays 800.
					eiheight = Request.QueryString("eiimgtmbheight")
				End If

			Else
				'show the full image here
				showfullimage(eiimg)
				Exit Sub
			End If
		Else
			'show the full image here
			showfullimage(eiimg)
			Exit Sub
		End If

		On Error Resume Next
	
		' GetThumbnailImage requires an abort callback; defaultdelegate returns False, so no abort
		' is requested.
		Callb = New System.Drawing.Image.GetThumbnailImageAbort(AddressOf defaultdelegate)

		If My.Computer.FileSystem.FileExists(Server.MapPath(eiimg)) = True Then

			Dim eimg As Drawing.Image = Drawing.Image.FromFile(Server.MapPath(eiimg))

			Dim newwidth As Short
			' An image smaller than the box on both sides keeps its own size: height becomes
			' eimg.Height and width is divided by 1.
			If eimg.Width < eiheight And eimg.Height < eiheight Then
				eiheight = eimg.Height
				newwidth = eimg.Width / (eimg.Height / eiheight)
			Else
				eiheight = eiheight
				newwidth = eimg.Width / (eimg.Height / eiheight)
			End If

			' Landscape results are capped by width: 1600x1200 with eiheight 800 gives newwidth
			' 1067, so width becomes 800 and height 1200/(1600/800)=600.
			If newwidth > eiheight Then

				newwidth = eiheight
				eiheight = eimg.Height / (eimg.Width / eiheight)
			ElseIf eiheight > eiheight Then
				eiheight = eiheight
				newwidth = eimg.Width / (eimg.Height / eiheight)
			End If


			If eimg.Width < 2 And eiheight > 149 Then
				eiheight = 150
			End If
			Dim eithumb As Drawing.Image = eimg.GetThumbnailImage(newwidth, eiheight, Callb, IntPtr.Zero)

			Response.ContentType = "image/jpeg"

			eithumb.Save(Response.OutputStream, System.Drawing.Imaging.ImageFormat.Jpeg)
			eithumb.Dispose()


			eimg.Dispose()


		End If
	End Sub


	Function defaultdelegate() As Boolean
		Return False
	End Function

	''' <summary>
	''' Builds a one-row table holding the image and a Back button in eiform1; the button posts to
	''' the referring page only when the browser sent one.
	''' </summary>
	Private Sub showfullimage(ByVal eiimg As String)
		Dim theimage As New System.Web.UI.WebControls.Image
		theimage.ImageUrl = eiimg
		theimage.CssClass = "eithumbsimg"

		Dim thebutton As New System.Web.UI.WebControls.Button
		thebutton.Text = "Back"
		thebutton.CssClass = "stdbutton1"
		If Request.UrlReferrer IsNot Nothing Then
			thebutton.PostBackUrl = Request.UrlReferrer.AbsoluteUri
		End If


		Dim newtable As New System.Web.UI.WebControls.Table
		Dim newrow As New System.Web.UI.WebControls.TableRow
		Dim cell1 As New System.Web.UI.WebControls.TableCell
		Dim cell2 As New System.Web.UI.WebControls.TableCell
		cell1.ID = "tbletd"
		newtable.ID = "tble"

		cell1.Controls.Add(theimage)
		cell2.Controls.Add(thebutton)

		newrow.Cells.Add(cell1)
		newrow.Cells.Add(cell2)
		newtable.Rows.Add(newrow)
		eiform1.Controls.Add(newtable)


	End Sub

	Private Sub addlargeimagebutton(ByVal eiimg As String)
		'used for ei.image... tag to redirect to here, other than the thumbnail page, will redirect to the submitted photo's actual picture
		Dim thebutton As New System.Web.UI.WebControls.Button
		thebutton.Text = "button1"
		' Posts back to this page asking for the 800-pixel thumbnail of the same image.
		thebutton.PostBackUrl = "eithumbs.aspx?eiimg=" & eiimg & "&eiimgtmbheight=800"
		eiform1.Controls.Add(thebutton)
	End Sub

End Class
