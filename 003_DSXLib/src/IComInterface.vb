Option Explicit On
Option Strict On

''' <summary>
''' Call Initialize first. LoadSound returns the index that PlaySound, StopSound and SetVolume
''' take, and Terminate comes last.
''' </summary>
Public Interface IComInterface

    '初期化
    '引数　：title：WindowTitle
    'これを実行してください
    Function Initialize(ByVal title As String) As Boolean

    '音源の読み込み
    '引数　：SourceName:音源のファイル名
    '        ：isLoop：再生する音源がループするかどうか
    Function LoadSound(ByVal sourceName As String, ByVal isLoop As Boolean) As Short

    '再生
    '引数　：index:指定したインデックスの音源を再生します
    Sub PlaySound(ByVal index As Short)

    '停止
    '引数　：index:指定したインデックスの音源を停止します
    Sub StopSound(ByVal index As Short)

    '音量調整
    Sub SetVolume(ByVal index As Short, ByVal vol As Integer)

    '終了処理
    Sub Terminate()

End Interface
