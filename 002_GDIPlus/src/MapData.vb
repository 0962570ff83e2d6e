''' <summary>
''' Holds the built-in map as flat integer, image-name and text tables, each read forward one item
''' per call through its own cursor. A loader has to call GetData in the exact order of the record
''' layout, because nothing marks where records begin. The cursors start at zero and are never
''' reset, so an instance can be read through only once. Reading past the end of a table raises
''' IndexOutOfRangeException.
''' </summary>
Public Class MapData
#Region "member"
    ''' <summary>
    ''' Next unread index into m_data, m_image and m_text respectively.
    ''' </summary>
    Private m_idxData As Integer
    Private m_idxImage As Integer
    Private m_idxText As Integer
    Private m_data As Integer()
    Private m_image As String()
    Private m_text As String()
#End Region

#Region "actions"
    Public Sub New()
        ' マップ凡例
        ' (0).(1).(... KINDS)
        ' (KINDS + 1).(color)
        ' (KINDS + 2).(num).(XXX).(YYY).(XXX).(YYY). (num X YYY)....

        m_data = New Integer() { _
            63, _
            51, _
            192, 192, 192, 10, 2,    30, 0,      60, 60, _
            192, 192, 192, 10, 2,    60, 60,     90, 0, _
            192, 192, 192, 10, 3,    60, 60,     20, 90,     90, 200, _
            192, 192, 192, 10, 3,    60, 60,     190, 120,   210, 160, _
            192, 192, 192, 10, 2,    120, 80,    170, 0, _
            192, 192, 192, 10, 2,    170, 110,   190, 60, _
            192, 192, 192, 10, 2,    190, 120,   220, 70, _
            192, 192, 192, 10, 2,    280, 0,     310, 120, _
            192, 192, 192, 10, 2,    290, 0,     460, 80, _
            192, 192, 192, 10, 2,    420, 0,     480, 20, _
            192, 192, 192, 10, 2,    0, 330,     50, 330, _
            192, 192, 192, 10, 2,    50, 240,    50, 460, _
            192, 192, 192, 10, 2,    50, 420,    100, 420, _
            192, 192, 192, 10, 2,    80, 230,    100, 450, _
            192, 192, 192, 10, 2,    90, 270,    160, 250, _
            192, 192, 192, 10, 2,    170, 200,   150, 450, _
            192, 192, 192, 10, 2,    200, 190,   200, 450, _
            192, 192, 192, 10, 2,    200, 320,   300, 320, _
            192, 192, 192, 10, 2,    200, 360,   250, 360, _
            192, 192, 192, 10, 3,    200, 230,   250, 250,   250, 360, _
            192, 192, 192, 10, 4,    375, 425,   375, 250,   475, 200,   640, 275, _
            192, 192, 192, 10, 4,    340, 375, 420, 375, 430, 325, 475, 330, _
            192, 192, 192, 10, 2,    410, 210, 500, 260, _
            192, 192, 192, 10, 2,    525, 225, 640, 275, _
            192, 192, 192, 10, 2,    510, 260, 640, 320, _
            192, 192, 192, 10, 2,    450, 425, 640, 510, _
            192, 192, 192, 10, 2,    560, 230, 475, 460, _
            192, 192, 192, 10, 2,    530, 410, 510, 475, _
            192, 192, 192, 10, 2,    600, 300, 550, 400, _
            192, 192, 192, 10, 2,    580, 360, 640, 380, _
            192, 192, 192, 10, 2,    640, 330, 600, 425, _
            192, 192, 192, 10, 2,    60, 475,  75, 640, _
            192, 192, 192, 10, 2,    75, 625,  160, 625, _
            192, 192, 192, 10, 2,    175, 470, 160, 640, _
            192, 192, 192, 10, 2,    175, 490, 240, 475, _
            192, 192, 192, 10, 3,    200, 640, 200, 510, 235, 500, _
            192, 192, 192, 10, 2,    200, 590, 250, 590, _
            192, 192, 192, 10, 2,    170, 550, 200, 550, _
            192, 192, 192, 10, 2,    250, 450, 225, 640, _
            192, 192, 192, 10, 2,    400, 475, 500, 520, _
            192, 192, 192, 10, 3,    450, 475, 425, 550, 470, 575, _
            192, 192, 192, 10, 2,    510, 500, 440, 640, _
            192, 192, 192, 10, 3,    490, 550, 550, 575, 530, 640, _
            192, 192, 192, 10, 2,    610, 530, 575, 640, _
            192, 255, 192, 15, 2,    190, 0, 300, 125, _
            192, 255, 192, 15, 2,    550, 160, 425, 450, _
            192, 255, 192, 15, 3,    400, 460, 380, 550, 475, 640, _
            192, 255, 192, 15, 2,    330, 150, 335, 430, _
            255, 192, 192, 20, 4,    0, 250, 300, 135, 575, 150, 640, 190, _
            255, 192, 192, 20, 4,    500, 0, 430, 175, 260, 375, 260, 640, _
            255, 192, 192, 20, 3,    0, 475, 357, 440, 640, 530, _
            6, _
            255, 0, 0, 4,    320, 325,    290, 360,    300, 375,   330, 330, _
            0, 0, 255, 4,    325, 130,    325, 150,    430, 150,   430, 130, _
            0, 0, 255, 4,    220, 450, 225, 460, 300, 450, 295, 440, _
            0, 0, 255, 6,    580, 40,     575, 75,     595, 80,    590, 100, _
            625, 105,    630, 50, _
            0, 0, 255, 8,    100, 310, 100, 325, 115, 325, 115, 350, _
            130, 350,    130, 325, 150, 325, 150, 310, _
            0, 0, 255, 8,    545, 300, 540, 315, 565, 325, 575, 315, _
            585, 320,    590, 315, 560, 300, 555, 305, _
            6, 310, 350, 375, 140, 260, 450, 610, 75, 125, 320, 560, 310 _
        }

        ' Parallel to m_text by index, and in the same order as the final six coordinate pairs in
        ' m_data.
        m_image = New String() { _
            "se.bmp", _
            "akebono.bmp", _
            "yotuya3.bmp", _
            "chuo.bmp", _
            "4syou.bmp", _
            "rekishi.bmp" _
        }

        m_text = New String() { _
            "青葉出版", _
            "曙橋", _
            "四谷三丁目", _
            "中央大学", _
            "四谷第四小", _
            "歴史博物館" _
        }

        m_idxData = 0
        m_idxImage = 0
        m_idxText = 0
    End Sub

    ''' <summary>
    ''' Returns the value at the cursor and then advances it; there is no peek or rewind.
    ''' </summary>
    Public Function GetData() As Integer
        Dim value As Integer = m_data(m_idxData)
        m_idxData = m_idxData + 1
        Return value
    End Function
    Public Function GetImage() As String
        Dim value As String = m_image(m_idxImage)
        m_idxImage = m_idxImage + 1
        Return value
    End Function
    Public Function GetText() As String
        Dim value As String = m_text(m_idxText)
        m_idxText = m_idxText + 1
        Return value
    End Function
#End Region

End Class
