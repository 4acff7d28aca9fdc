Imports System.Collections.Generic
Imports System.Drawing.Printing

Namespace Printing

    ''' <summary> Representa uma cópia somente-leitura de um PrintDocument,
    ''' reproduzindo as páginas criadas por um PrintDocumentBuilder. </summary>
    ''' <remarks> Mantém a lista de páginas. Todo o resto é herdado da classe
    ''' base. </remarks>
    Friend Class PlaybackPrintDocument
        Inherits PrintDocument

        Private _current As Integer
        ''' <summary>
        ''' This document owns the page images, and Clear disposes them.
        ''' </summary>
        Private ReadOnly _pages As New List(Of PrintPageInfo)

        Public Sub AddPage(ByVal pageInfo As PrintPageInfo)
            _pages.Add(pageInfo)
        End Sub

        Public Sub Clear()
            For Each obj In _pages
                If obj.Image IsNot Nothing Then obj.Image.Dispose()
            Next

            _pages.Clear()
        End Sub

        Protected Overrides Sub OnBeginPrint(ByVal e As PrintEventArgs)
            If _pages.Count = 0 Then
                ' A document with no recorded pages cancels the print job.
                e.Cancel = True
            End If

            ' Reset here so the same document can be printed again.
            _current = 0
        End Sub

        Protected Overrides Sub OnPrintPage(ByVal e As PrintPageEventArgs)
            e.Graphics.DrawImage(_pages(_current).Image, 0, 0)

            _current += 1

            ' HasMorePages is left False after the last page, which ends the job.
            If _current < _pages.Count Then
                e.HasMorePages = True
            End If
        End Sub

        Protected Overrides Sub OnQueryPageSettings(ByVal e As QueryPageSettingsEventArgs)
            ' Runs before OnPrintPage for the same index, so each page prints with its own
            ' recorded settings.
            e.PageSettings = _pages(_current).PageSettings
        End Sub

    End Class

End Namespace
