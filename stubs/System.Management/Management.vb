' WMI のスタンドイン（Windows 以外でのビルド用）。
' Mono には WMI が無いため、MdlFunc.GetMacAddress が呼ぶメンバーだけを、
' この端末のネットワークアダプター（System.Net.NetworkInformation）から実際に組み立てて返す。

Namespace System.Management

    ''' <summary>WQL クエリの実行</summary>
    Public Class ManagementObjectSearcher

        Private ReadOnly m_className As String

        ''' <param name="queryString">SELECT * FROM クラス名</param>
        Public Sub New(queryString As String)
            m_className = queryString.Substring(queryString.ToUpperInvariant().LastIndexOf(" FROM ") + 6).Trim()
        End Sub

        ''' <summary>クエリ結果を取得する（Win32_NetworkAdapterConfiguration のみ）</summary>
        Public Function [Get]() As ManagementObjectCollection
            ' Any class other than Win32_NetworkAdapterConfiguration throws NotSupportedException
            ' here, unlike WMI, which runs a query against any class it provides.
            If Not String.Equals(m_className, "Win32_NetworkAdapterConfiguration", StringComparison.OrdinalIgnoreCase) Then
                Throw New NotSupportedException(m_className)
            End If

            Dim result As New ManagementObjectCollection()
            For Each nic As NetworkInterface In NetworkInterface.GetAllNetworkInterfaces()
                If nic.NetworkInterfaceType = NetworkInterfaceType.Loopback Then Continue For
                ' アダプターが起動中で IP アドレスを持つ場合のみ IP 有効とする
                Dim obj As New ManagementObject()
                obj("IPEnabled") = nic.OperationalStatus = OperationalStatus.Up AndAlso nic.GetIPProperties().UnicastAddresses.Count > 0
                ' WMI と同じく 02:FC:00:00:00:01 の形式にする
                obj("MacAddress") = String.Join(":", nic.GetPhysicalAddress().GetAddressBytes().Select(Function(b) b.ToString("X2")))
                result.Add(obj)
            Next
            Return result
        End Function
    End Class

    ''' <summary>クエリ結果の一覧</summary>
    Public Class ManagementObjectCollection
        Inherits List(Of ManagementObject)
    End Class

    ''' <summary>WMI オブジェクト（プロパティ名で値を引く）</summary>
    Public Class ManagementObject
        Inherits Dictionary(Of String, Object)
    End Class

End Namespace
