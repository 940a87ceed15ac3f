' Builds absolute folder paths under the application folder: each function passes ⅩAppフォルダ名()
' through Ⅹパスセパレータ付加 with "\" and then appends a folder name.
Option Explicit On
Imports VB = Microsoft.VisualBasic
Imports System.Net.Mail    '★
Imports System.IO          '★ fileを扱うときイルバック
Imports System.Math

Module AppBas
    Public gggAppIniFile As 五clsAppINI
    '
    Friend Function 絶対パス_QuanerioCOM辞書_Folder() As String
        絶対パス_QuanerioCOM辞書_Folder = Ⅹパスセパレータ付加(ⅩAppフォルダ名(), "\") & "..\QuanerioCOM辞書"
    End Function
    Friend Function 絶対パス_AppPathCurSubFolder(ByVal rSubFolderName As String) As String
        絶対パス_AppPathCurSubFolder = Ⅹパスセパレータ付加(ⅩAppフォルダ名(), "\") & rSubFolderName
    End Function
End Module
