' Records printed pages through a preview print controller and packages them as a
' PlaybackPrintDocument. Calls must come in order: StartPrint, then one StartPage and EndPage pair
' per page, then EndPrint. Only after that does GetPrintDocument return a filled document.
Imports System.Collections.Generic
Imports System.Drawing
Imports System.Drawing.Printing

Namespace Printing

    ''' <summary> Produz um PlaybackPrintDocument a partir de um conjunto de
    ''' chamadas aos métodos públicos. </summary>
    Friend Class PrintDocumentBuilder
        Private _currentPage As PrintPageInfo
        Private _currentEventArgs As PrintPageEventArgs
        Private _pages As List(Of PrintPageInfo)
        Private _controller As PreviewPrintController
        Private _document As PlaybackPrintDocument

        Public Sub New()
        End Sub

        Public Sub EndPage()
            ' Pages join the list in the same order the controller records them, so EndPrint can
            ' match page i with preview image i.
            _pages.Add(_currentPage)
            _controller.OnEndPage(_document, _currentEventArgs)
        End Sub

        Public Sub EndPrint()
            _controller.OnEndPrint(_document, New PrintEventArgs())

            Dim imageListValue = _controller.GetPreviewPageInfo()

            For i = 0 To _pages.Count - 1
                Dim pageInfo = _pages(i)
                ' Each page takes the rendered image at its own index from the controller.
                pageInfo.Image = imageListValue(i).Image
                _document.AddPage(pageInfo)
            Next
        End Sub

        Public Function GetPrintDocument() As PlaybackPrintDocument
            Return _document
        End Function

        Public Function StartPage(ByVal pageSettings As PageSettings, ByVal marginBounds As Rectangle, _
                                  ByVal pageBounds As Rectangle) As Graphics
            _currentPage = New PrintPageInfo()
            ' Cloned so that later changes to the caller's settings do not alter the stored page.
            _currentPage.PageSettings = DirectCast(pageSettings.Clone(), PageSettings)
            _currentEventArgs = New PrintPageEventArgs(Nothing, marginBounds, pageBounds, pageSettings)

            Dim result = _controller.OnStartPage(_document, _currentEventArgs)
            ' Coordinates drawn on this Graphics are read as device pixels.
            result.PageUnit = GraphicsUnit.Pixel

            Return result
        End Function

        Public Sub StartPrint(ByVal printerSettings As PrinterSettings)
            ' Everything is rebuilt here, so each StartPrint begins a fresh document.
            _pages = New List(Of PrintPageInfo)()
            _controller = New PreviewPrintController()
            _document = New PlaybackPrintDocument()
            _document.PrintController = New StandardPrintController()
            ' Cloned so the finished document does not follow later changes to the caller's
            ' printer settings. Mono's clone names the default printer, so the name is set again.
            _document.PrinterSettings = DirectCast(printerSettings.Clone(), PrinterSettings)
            _document.PrinterSettings.PrinterName = printerSettings.PrinterName

            _controller.OnStartPrint(_document, New PrintEventArgs())
        End Sub

    End Class

End Namespace
