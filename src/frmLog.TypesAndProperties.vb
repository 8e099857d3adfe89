Option Strict Off
Option Explicit On

Imports System.Data.Odbc

Partial Public Class frmLog
    Inherits System.Windows.Forms.Form

    '読込位置（呼び出し元）
    ''' <summary>
    ''' The values are image numbers for the history entries, so changing a value changes which
    ''' image an entry shows.
    ''' </summary>
    Private Enum EnumDataImage As Integer
        STATION = 0             '測定記録イメージ数字：測定履歴
        USER = 1                '測定記録イメージ数字：利用者
        YEARMONTH = 2           '測定記録イメージ数字：年月日
        INTERVAL = 3            '測定記録イメージ数字：自動測定データ
        ALARM = 4               '測定記録イメージ数字：漏れ警報記録一覧
        CALIBRATION = 5         '測定記録イメージ数字：校正記録一覧
        TEST = 6                '測定記録イメージ数字：自己診断記録一覧
        EVNT = 7                '測定記録イメージ数字：設定値記録一覧
        INTERVAL_GRAPH = 8      '測定記録イメージ数字：自動測定データグラフ
        ALARM_GRAPH = 9         '測定記録イメージ数字：漏れ警報記録一覧グラフ
        LIST = 10                '測定記録イメージ数字：定例一覧
        EVENTDATA = 11           '測定記録イメージ数字：イベント一覧発生記録
        MEMO = 12                '測定記録イメージ数字：メモ記録
        NOTE = 13                '測定記録イメージ数字：メモ
        BARHOLE = 14            '測定記録イメージ数字：バーホール検知
        BARHOLE_G = 15           '測定記録イメージ数字：バーホール検知グラフ
        SNAPSHOT = 16           '測定記録イメージ数字：スナップショット
        SNAPSHOT_G = 17           '測定記録イメージ数字：スナップショットグラフ
        LEAKSNAP = 18           '測定記録イメージ数字：漏れ検知直後スナップ
        LEAKSNAP_G = 19           '測定記録イメージ数字：漏れ検知直後スナップグラフ
        ALARMCHECK = 20         '測定記録イメージ数字：警報チェック記録
        SETTING = 21            '測定記録イメージ数字：機器設定内容
        DEVICE_Force = 22
        DEVICE_ForceCL = 23
        DEVICE_ForceSM = 24
        DEVICE_GW3 = 25
        DEVICE_GW3CL = 26
        DEVICE_GW3SM = 27
        DEVICE_04 = 28          '2016.10.11 ADD
        DEVICE_04CL = 29
        DEVICE_04SM = 30
    End Enum
    Private Structure PrintAttr
        Public Width As Single         '幅
        Public StrFormat As StringFormat '文字配置
        Public ColumnName As String   'ListViewのカラム名
    End Structure
    '----- V1.20 20150116 add start
    '----- V1.20 20150116 add end


    '****************************************************************
    'タイトル  :フォーム上でのキー操作
    'NAME      :frmHistory_KeyDown(object, KeyEventArgs
    'Date      :
    '変更      :
    '処理説明  :F5で再表示する
    '****************************************************************
    Private Sub frmHistory_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles MyBase.KeyDown
        ' m_DoNotExec is raised only around the rebuild, so RefreshHistoryTree redraws the tree
        ' without starting a log read or grid fill. If RefreshHistoryTree throws, the flag is
        ' never lowered and later log reads stay cancelled.
        If e.KeyCode = Windows.Forms.Keys.F5 Then
            '一度処理をキャンセルして再表示する
            m_DoNotExec = True
            RefreshHistoryTree()
            m_DoNotExec = False
        End If
    End Sub

#Region "vhcl"

    '****************************************************************
    '機能 : フォーム上でのキー操作(tvwHistory)
    '駆動 : KeyDown
    '変更 :
    '****************************************************************
    Private Sub tvwHistory_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles tvwHistory.KeyDown
        If e.Alt = True Then
            If e.KeyCode = Keys.D Then '［ALT］＋［D］ｷｰ？
                ' Both arguments are passed as Nothing, so the delete handler must not read sender
                ' or e.
                mniDeleteTree_Click(Nothing, Nothing)
            End If
        End If
    End Sub
    '/****************************************************************
    '機能 : フォーム上でのキー操作( lvwHistory)
    '駆動 : KeyDown
    '変更 :
    '****************************************************************
    Private Sub lvwHistory_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles lvwHistory.KeyDown
        If e.Alt = True Then
            If e.KeyCode = Keys.D Then '［ALT］＋［D］ｷｰ？
                ' Both arguments are passed as Nothing, so the delete handler must not read sender
                ' or e.
                mniDeleteList_Click(Nothing, Nothing)
            End If
        End If
    End Sub
    '****************************************************************
    '機能 : フォーム上でのマウスダウン---右クリックでの挙動( tvwHistory)
    '駆動 : MouseDown
    '変更 :
    '****************************************************************
    Private Sub tvwHistory_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles tvwHistory.MouseDown
        If e.Button = MouseButtons.Right Then '右クリックだったらば
            ' A TreeView does not select on a right click by itself, so the node under the pointer
            ' is selected here and later actions work on it. Over empty space GetNodeAt gives
            ' Nothing and the current selection is kept.
            m_lastClickTreeNode = tvwHistory.GetNodeAt(e.X, e.Y) '選択したノードを格納
            If m_lastClickTreeNode IsNot Nothing Then '選択したノードがNullじゃない
                tvwHistory.SelectedNode = m_lastClickTreeNode '選択を変更
            End If
        End If
    End Sub
    '/****************************************************************
    '機能 : フォーム上でのマウスダウン( lvwHistory)
    '駆動 : MouseDown
    '変更 :
    '****************************************************************
    Private Sub lvwHistory_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles lvwHistory.MouseDown
        If e.Button = MouseButtons.Right Then '右クリック
            ' Unlike the tree, the list selection is not changed here. A right click on empty
            ' space overwrites the stored item with Nothing.
            m_lastClickListItem = lvwHistory.GetItemAt(e.X, e.Y)
        End If
    End Sub
#End Region


    '****************************************************************
    '機能 : 接続機器の形式を返す
    '駆動 :  'PUBLIC FUNCTION-CONNECTCHECK-NAME=　Dockable
    '変更 : 
    '****************************************************************
    Public Property Model() As String
        Get
            ' The setter does no checking, so Nothing or an empty string is stored as given.
            Model = m_Model
        End Get
        Set(ByVal value As String)
            m_Model = value
        End Set
    End Property
    '****************************************************************
    '機能 : 現在の機器Noを返す
    '駆動 :  'PUBLIC FUNCTION-CONNECTCHECK-NAME=　Dockable
    '変更 : 
    '****************************************************************
    Public Property SerialNo() As String
        Get
            SerialNo = m_SerialNo
        End Get
        Set(ByVal value As String)
            m_SerialNo = value
        End Set
    End Property
    '***************************************************
    '内容 : プロパティWhereFromを返す
    'PROGRAMMER : 
    'DATE : 
    '***************************************************
    Public Property whereFrom() As enumWhereFrom
        Get
            whereFrom = m_whereFrom
        End Get
        Set(ByVal value As enumWhereFrom)
            m_whereFrom = value
        End Set
    End Property

    'LogHeaderのコンテキストメニューを作成（設定「機器設定内容」）
    Private Sub mnuHeaderSetup()
        Dim Model As String
        ' This needs at least one selected item with five or more subitems, otherwise the indexing
        ' throws. The local Model hides the Model property inside this method.
        Model = lvwHistory.SelectedItems(0).SubItems(4).Text
        '----- V1.20 20150116 add start
        '全て表示の場合、コンテキストメニューを削除
        lhdHeader.ContextMenu = Nothing
    End Sub

    ''' <summary>
    ''' Numbering starts at 1 and does not match EnumDataImage. For example, ALARM is 1 here but 4
    ''' there, so a value cannot be cast from one enum to the other.
    ''' </summary>
    Private Enum enumLogType As Integer
        ALARM = 1               '漏れ警報記録          
        CALIBRATION = 2         '校正記録一覧          
        EVNT = 3                '設定値記録            
        INTERVAL = 4            '自動測定データ        
        MEMO = 5                'メモ記録              
        TEST = 6                '自己診断記録一覧      
        BARHOLE = 7             'バーホール検知        
        SNAPSHOT = 8            'スナップショット      
        LEAKSNAP = 9            '漏れ検知直後スナップ  
        SETTING = 10            '機器設定内容
        ALARM_CHECK = 11        '警報チェック記録
        CALIBRATION_SM = 12     '簡易遠隔校正記録
        TEST_SM = 13            '簡易遠隔自己診断記録
        ALARM_CHECK_SM = 14     '簡易遠隔警報チェック記録
        BENZENESNAP = 15        'ベンゼンスナップ
        CalGas = 2              'SimpleJudge: CHISTORY (= CALIBRATION)
        Bump = 6                'SimpleJudge: BUMP (l_type 6)
        Alm = 11                'SimpleJudge: ALARM_CHECK (= ALARM_CHECK)
    End Enum

    ''' <summary>
    ''' MAIN is 0, so a whereFrom that was never set reads as MAIN.
    ''' </summary>
    Public Enum enumWhereFrom As Short
        DEVICE = 1
        MAIN = 0
        RESULT = 2
    End Enum

End Class
