' Builds a per-machine identifier, offers single-value hardware and network lookups through WMI,
' and exports in-memory bitmaps to PDF. GetId tries the first IP-enabled adapter's MAC, then the
' first drive's model, then an address parsed from ipconfig output run through the nested Cmd
' helper. It moves to the next source only while the value is empty or twelve zeros. It then
' appends a stored setting and the machine name and keeps a 16-hex-character slice of the MD5.
' Most query helpers scan every WMI instance and keep the last value, a few stop at the first, and
' PDF2024 writes each bitmap in Ilist to its own A4 page, scaled to fit and centred.
Imports System.IO
Imports System.Drawing.Imaging
Imports PdfSharp

Imports PdfSharp.Drawing
Imports PdfSharp.Pdf
Namespace CyvoTo
''' <summary>
''' 易字帖软件标识类
''' </summary>
Public Class id
    Private IdPath As String
    Public Sub New()
        ' Appending an empty string turns a Nothing command line into an empty string.
        IdPath = System.Environment.CommandLine & ""
    End Sub
    ''' <summary>
    ''' Each lookup sits in its own Try, so a failing source leaves id unchanged and the next
    ''' fallback still runs; each Trace line logs the value after that stage.
    ''' </summary>
    Public Function GetId() As String
        Dim id = ""
        Try
            ' WMI gives the MAC as colon-separated pairs, so six pairs become 12 hex characters
            ' after the separators are removed; Left keeps at most 12 and yields "" when no
            ' adapter is IP-enabled.
            id = Left(GetMacAddress().ToString().Replace("-", "").Replace(":", ""), 12)
            Trace.WriteLine(Tlog.时间类名 & "=" & id)
        Catch ex As Exception

        End Try
        Try
            ' This fallback returns the first drive's Model text rather than a MAC, so id need not
            ' be 12 characters long from here on.
            If id = "000000000000" Or id = "" Then id = GetDiskSerialNumber()
            Trace.WriteLine(Tlog.时间类名 & "=" & id)
        Catch ex As Exception

        End Try
        Try
            ' GetMacByIpConfig can return Nothing, which the concatenation below treats as an
            ' empty string, or the seconds value from checkTime when its parsing throws.
            If id = "000000000000" Or id = "" Then id = GetMacByIpConfig()
            Trace.WriteLine(Tlog.时间类名 & "=" & id)
        Catch ex As Exception

        End Try
        Dim li = Setting.Read("Other", "SoftId", "")
        ' Every part of this string feeds the ID, so changing the separators, the "SoftId" setting
        ' or the machine name gives a different ID. Example: "001A2B3C4D5E" & "FenmetraSoft<FJ>" &
        ' "" & "<CP>" & "PC1".
        Dim text = id & "FenmetraSoft<FJ>" & li & "<CP>" & GetComputerName()
        ' This trace still shows the unhashed id.
        Trace.WriteLine(Tlog.时间类名 & "=" & id)
        ' MD5Y with 16 hashes the ASCII bytes and keeps digest bytes 4 to 11, so the result is
        ' always 16 lowercase hex characters.
        id = MD5Y(text, 16)
        Trace.WriteLine(Tlog.时间类名 & "=" & id)
        Return id
    End Function
    ''' <summary>
    ''' Walks the ipconfig output line by line: each Physical Address line is collected, a DNS
    ''' Servers line whose value holds "::" discards everything collected so far, and the first
    ''' NetBIOS line saying Enabled after at least one address returns the latest one. Without such
    ''' a line it returns the first collected address, or Nothing if none.
    ''' </summary>
    Public Function GetMacByIpConfig() As String
        Try
            Dim macs As List(Of String) = New List(Of String)()
            ' Code page 437 is selected first because the label checks below compare against
            ' English text.
            Dim text As String = Cmd.RunCmd("chcp 437&&ipconfig/all")
            ' Splitting on both CR and LF with empty entries removed yields one element per text
            ' line.
            Dim array() As String = text.Split(System.Environment.NewLine.ToCharArray(), StringSplitOptions.RemoveEmptyEntries)
            For Each line As String In array.[Select](Function(l) l.Trim())
                If Not String.IsNullOrEmpty(line) Then
                    If line.StartsWith("Physical Address") Then
                        ' The value is taken from index 36 of the trimmed line, past the dotted
                        ' label; a line shorter than 36 characters throws and ends in the Catch.
                        macs.Add(line.Substring(36))
                    ElseIf line.StartsWith("DNS Servers") AndAlso line.Length > 36 AndAlso line.Substring(36).Contains("::") Then
                        macs.Clear()
                    ElseIf macs.Count > 0 AndAlso line.StartsWith("NetBIOS") AndAlso line.Contains("Enabled") Then
                        Return macs.Last()
                    End If
                End If

            Next

            Return macs.FirstOrDefault()
        Catch
            ' Any exception returns the seconds count from checkTime in place of an address.
            Return checkTime()
        End Try

    End Function
    ''' <summary>
    ''' 获取本机IP密钥
    ''' </summary>
    ''' <returns></returns>
    Public Function IP密钥() As String
        ' Each address of the local host gets a leading "-", so two addresses A and B give "-A-B";
        ' an empty list gives an empty string.
        Dim addressList = System.Net.Dns.GetHostEntry(System.Net.Dns.GetHostName).AddressList()
        Dim SS = ""
        For I = 0 To UBound(addressList)
            Dim ip = (addressList(I)).ToString
            SS = SS & "-" & ip
        Next
        Return SS
    End Function
    '获取CPUID
    Public Function GetCPUID() As String
        Dim CPUID As String = ""
        Dim cimobject1 As New System.Management.ManagementClass("Win32_Processor")
        Dim moc1 As System.Management.ManagementObjectCollection = cimobject1.GetInstances
        Dim mo1 As System.Management.ManagementObject
        For Each mo1 In moc1
            ' With several processors the last instance's ProcessorId is the one returned.
            CPUID = mo1.Properties("ProcessorId").Value.ToString
        Next
        Return CPUID
    End Function

    '获取硬盘型号
    Public Function GetDiskSerialNumber() As String
        Dim diskSerial As String = ""
        Dim moc As System.Management.ManagementObjectCollection
        Dim mo As System.Management.ManagementObject
        Try
            Dim cimobject As System.Management.ManagementClass = New System.Management.ManagementClass("Win32_DiskDrive")
            moc = cimobject.GetInstances()
            For Each mo In moc
                ' Only the first drive's Model property is read; any WMI error leaves an empty
                ' string.
                diskSerial = DirectCast(mo.Properties("Model").Value, String)
                Exit For
            Next

        Catch ex As Exception

        End Try
        Return diskSerial
    End Function

    '获取网卡MAC地址
    Public Function GetMacAddress() As String
        Dim strMac As String = ""
        Dim moc As System.Management.ManagementObjectCollection
        Try
            Dim cimobject = New System.Management.ManagementClass("Win32_NetworkAdapterConfiguration")
            moc = cimobject.GetInstances()
            For Each mo As System.Management.ManagementObject In moc
                ' The first adapter flagged IPEnabled supplies the MAC; no such adapter, or any
                ' error, gives an empty string.
                If CType(mo.Item("IPEnabled"), Boolean) = True Then
                    strMac = mo.Item("MacAddress").ToString()
                    Exit For
                End If
            Next
        Catch
            strMac = ""
        End Try

        Return strMac
    End Function

    '获取IP地址
    Public Function GetIPAddress() As String
        Dim st As String = ""
        Dim mc As System.Management.ManagementClass
        Dim moc As System.Management.ManagementObjectCollection
        mc = New System.Management.ManagementClass("Win32_NetworkAdapterConfiguration")
        moc = mc.GetInstances()
        For Each mo As System.Management.ManagementObject In moc
            If CType(mo.Item("IPEnabled"), Boolean) = True Then
                ' Takes element 0 of the IpAddress array of the first IP-enabled adapter; there is
                ' no Try here, so WMI errors reach the caller.
                st = CType(mo.Properties("IpAddress").Value, System.Array).GetValue(0).ToString()
                Exit For
            End If
        Next
        Return st
    End Function

    '获取当前登录用户名
    Public Function GetUserName() As String
        Return System.Environment.UserName()
    End Function

    '获取本机名称
    Public Function GetComputerName() As String
        Return System.Environment.MachineName()
    End Function

    '获取系统类型
    Public Function GetSystemType() As String
        Dim st As String = ""
        Dim mc As System.Management.ManagementClass
        Dim moc As System.Management.ManagementObjectCollection
        Dim mo As System.Management.ManagementObject

        mc = New System.Management.ManagementClass("Win32_ComputerSystem")
        moc = mc.GetInstances()
        For Each mo In moc
            ' The loop keeps the last instance's value.
            st = mo("SystemType").ToString()
        Next
        Return st
    End Function

    '获取物理内存
    Public Function GetPhysicalMemory() As String
        Dim st As String = ""
        Dim mc As System.Management.ManagementClass
        Dim moc As System.Management.ManagementObjectCollection
        Dim mo As System.Management.ManagementObject

        mc = New System.Management.ManagementClass("Win32_ComputerSystem")
        moc = mc.GetInstances()
        For Each mo In moc
            ' TotalPhysicalMemory is a byte count, returned as its decimal text.
            st = mo("TotalPhysicalMemory").ToString()
        Next
        Return st
    End Function

    '获取显卡即插即用ID
    Public Function GetVideoPNPID() As String
        Dim searcher As New System.Management.ManagementObjectSearcher("Select * from Win32_VideoController")
        Dim st As String = ""

        ' This and the similar searcher loops below overwrite st each pass, so the last matching
        ' device's value is returned, or an empty string when nothing matches.
        For Each current As System.Management.ManagementObject In searcher.Get()
            st = current("PNPDeviceID").ToString()
        Next
        Return st
    End Function

    '获取声卡即插即用ID
    Public Function GetSoundPNPID() As String
        Dim searcher As New System.Management.ManagementObjectSearcher("Select * from Win32_SoundDevice")
        Dim st As String = ""

        For Each current As System.Management.ManagementObject In searcher.Get()
            st = current("PNPDeviceID").ToString()
        Next
        Return st
    End Function

    '获取CPU版本号
    Public Function GetCPUVersion() As String
        Dim searcher As New System.Management.ManagementObjectSearcher("Select * from Win32_Processor")
        Dim st As String = ""

        For Each current As System.Management.ManagementObject In searcher.Get()
            st = current("Version").ToString()
        Next
        Return st
    End Function

    '获取CPU名称
    Public Function GetCPUName() As String
        Dim searcher As New System.Management.ManagementObjectSearcher("Select * from Win32_Processor")
        Dim st As String = ""

        For Each current As System.Management.ManagementObject In searcher.Get()
            st = current("Name").ToString()

        Next
        Return st
    End Function

    '获取CPU厂商
    Public Function GetCPUManufacturer() As String
        Dim searcher As New System.Management.ManagementObjectSearcher("Select * from Win32_Processor")
        Dim st As String = ""

        For Each current As System.Management.ManagementObject In searcher.Get()
            st = current("Manufacturer").ToString()
        Next
        Return st
    End Function

    '获取主板厂商
    Public Function GetBoardManufacturer() As String
        Dim board As New Management.SelectQuery("Select * from Win32_BaseBoard")
        Dim search As New Management.ManagementObjectSearcher(board)
        Dim en As System.Management.ManagementObjectCollection.ManagementObjectEnumerator = search.Get.GetEnumerator
        ' Only the first base-board result is read, through the enumerator.
        en.MoveNext()
        Return en.Current.GetPropertyValue("Manufacturer").ToString
    End Function

    '获取主板序列号
    Public Function GetBoardID() As String
        Dim searcher As New System.Management.ManagementObjectSearcher("Select * from Win32_BaseBoard")
        Dim st As String = ""

        For Each current As System.Management.ManagementObject In searcher.Get()
            st = current("SerialNumber").ToString()
        Next
        Return st
    End Function

    '获取主板类型
    Public Function GetBoardType() As String
        Dim searcher As New System.Management.ManagementObjectSearcher("Select * from Win32_BaseBoard")
        Dim st As String = ""

        For Each current As System.Management.ManagementObject In searcher.Get()
            st = current("Product").ToString()
        Next
        Return st
    End Function

    '获取BIOS序列号
    Public Function GetBIOSSerialNumber() As String

        Try
            Dim searcher As New System.Management.ManagementObjectSearcher("Select * From Win32_BIOS")
            Dim serial As String = ""
            Dim queryCollection As System.Management.ManagementObjectCollection = searcher.Get()
            Dim moItem As System.Management.ManagementObject
            For Each moItem In queryCollection
                ' The value is trimmed; any failure, including a missing SerialNumber, returns an
                ' empty string through the Catch.
                serial = moItem("SerialNumber").ToString.Trim
            Next

            Return serial

        Catch
            Return ""
        End Try

    End Function

    '获取CPU序列号
    Public Function GetCPUSerialNumber() As String

        Try
            Dim searcher As New System.Management.ManagementObjectSearcher("Select * From Win32_Processor")
            Dim serial As String = ""
            Dim queryCollection As System.Management.ManagementObjectCollection = searcher.Get()
            Dim moItem As System.Management.ManagementObject
            For Each moItem In queryCollection
                serial = moItem("ProcessorId").ToString.Trim
            Next

            Return serial

        Catch
            Return ""
        End Try

    End Function

    '获取硬盘序列号（正确）
    Public Function GetHardDiskSerialNumber() As String
        Try
            Dim searcher As New System.Management.ManagementObjectSearcher("SELECT * FROM Win32_PhysicalMedia")
            Dim queryCollection As System.Management.ManagementObjectCollection = searcher.Get()
            Dim serial As String = ""
            For Each moAdapter As System.Management.ManagementObject In queryCollection
                ' Stops at the first physical medium.
                serial = moAdapter("SerialNumber").ToString.Trim
                Exit For
            Next
            Return serial
        Catch
            Return ""
        End Try
    End Function

    '获取网卡硬件地址
    Public Function GetNetCardMACAddress() As String
        Try
            Dim MAC As String = ""
            ' The WQL filter keeps adapters that have a MAC and whose Manufacturer is not
            ' 'Microsoft'; the loop returns the last such adapter's MAC.
            Dim mos As New System.Management.ManagementObjectSearcher("SELECT * FROM Win32_NetworkAdapter WHERE ((MACAddress Is Not NULL) AND (Manufacturer <> 'Microsoft'))")
            Dim moc As System.Management.ManagementObjectCollection = mos.Get()
            For Each mo As System.Management.ManagementObject In moc
                MAC = mo("MACAddress").ToString.Trim
            Next

            Return MAC

        Catch
            Return ""
        End Try
    End Function
    ''' <summary>
    ''' 自定义md5
    ''' </summary>
    ''' <param name="strSource"></param>
    ''' <param name="Code"></param>
    ''' <returns></returns>
    Private Function MD5Y(ByVal strSource As String, ByVal Code As Int16) As String
        Dim byteSource() As Byte
        Dim byteResult() As Byte
        Dim strResult As String
        Dim i As Integer
        ' ASCIIEncoding replaces each non-ASCII character with '?', so differing non-ASCII texts
        ' of equal length hash the same.
        byteSource = New System.Text.ASCIIEncoding().GetBytes(strSource)
        byteResult = System.Security.Cryptography.HashAlgorithm.Create("MD5").ComputeHash(byteSource)
        strResult = ""
        ' Code 16 keeps digest bytes 4 to 11, eight bytes or 16 hex digits; any other Code gives
        ' all 32.
        Select Case Code
            Case 16
                For i = 4 To 11
                    ' Hex drops leading zeros, so PadLeft restores them: byte 5 becomes "05".
                    strResult += Hex(byteResult(i)).PadLeft(2, "0")
                Next i
            Case 32
                For i = 0 To 15
                    strResult += Hex(byteResult(i)).PadLeft(2, "0")
                Next i
            Case Else
                For i = 0 To 15
                    strResult += Hex(byteResult(i)).PadLeft(2, "0")
                Next i
        End Select

        MD5Y = strResult.ToLower
    End Function
    ''' <summary>
    ''' Returns the file's MD5 as 32 lowercase hex characters from the "x2" format.
    ''' </summary>
    Public Function Md5F(filePath As String) As String

        Dim CalculateHash As System.Text.StringBuilder = New System.Text.StringBuilder()
        Using md5 As System.Security.Cryptography.MD5CryptoServiceProvider = New System.Security.Cryptography.MD5CryptoServiceProvider()
            ' File.Copy does not overwrite, so an existing "<path>e" file makes this throw. The
            ' copy is deleted once hashing ends, whether or not it succeeds.
            System.IO.File.Copy(filePath, filePath & Convert.ToString("e"))
            Try

            Using fileStream As System.IO.FileStream = New System.IO.FileStream(filePath & Convert.ToString("e"), System.IO.FileMode.Open)
                Dim hash As Byte() = md5.ComputeHash(fileStream)

                For i As Int32 = 0 To hash.Length - 1
                    CalculateHash.Append(hash(i).ToString("x2"))
                Next
            End Using

            Finally
                System.IO.File.Delete(filePath & Convert.ToString("e"))
            End Try
        End Using

        Return CalculateHash.ToString
    End Function
    ''' <summary>
    ''' Returns whole seconds between the fixed start time in the string and Now, both taken as
    ''' local time; with no declared type the result is an Object.
    ''' </summary>
    Private Function checkTime()
        checkTime = DateDiff("s", "1970-1-1 0:0:0", Now)
    End Function
    ''' <summary>
    ''' Runs one command line in a hidden cmd.exe and returns everything it wrote to standard
    ''' output.
    ''' </summary>
    Class Cmd
        Private Shared CmdPath As String = "C:\Windows\System32\cmd.exe"
        Public Shared Function RunCmd(cmd As String) As String
            ' Trailing ampersands are dropped before "&exit" is appended, so "ipconfig/all&&"
            ' becomes "ipconfig/all&exit"; the exit ends the shell, which lets ReadToEnd below
            ' return.
            cmd = cmd.Trim().TrimEnd("&"c) & "&exit"
            Using p As Process = New Process()
                p.StartInfo.FileName = CmdPath
                p.StartInfo.UseShellExecute = False
                p.StartInfo.RedirectStandardInput = True
                p.StartInfo.RedirectStandardOutput = True
                p.StartInfo.RedirectStandardError = True
                p.StartInfo.CreateNoWindow = True
                p.Start()
                p.StandardInput.WriteLine(cmd)
                p.StandardInput.AutoFlush = True
                ' Output is read to the end before WaitForExit; error output is redirected but not
                ' part of the result.
                Dim output As String = p.StandardOutput.ReadToEnd()
                p.WaitForExit()
                p.Close()
                Return output
            End Using
        End Function
    End Class
End Class
''' <summary>
''' Holds the page size and images for a PDF export; LiToPDF asks for a path and writes the file.
''' </summary>
Public Class PDF2024


    ''' <summary>
    ''' A4 in PDF points, about 595 by 842; it drives scaling and centring, while each page's size
    ''' is set to A4 separately, so the two must stay in step.
    ''' </summary>
    Public Property Psize As XSize = PageSizeConverter.ToSize(PageSize.A4)

    ''' <summary>
    ''' Images in page order; only each Pimg's Btm bitmap is drawn.
    ''' </summary>
    Public Property Ilist As List(Of Pimg) = New List(Of Pimg)()

    Public Sub LiToPDF()
        Dim pt As String = String.Empty

        Dim dg As New Microsoft.Win32.SaveFileDialog()

        ' The suggested name joins a timestamp with hours in 12-hour form and a value from 替换.真随机.
        dg.FileName = "易字帖" & Format(Now, "MMddhhmmss") & CStr(替换.真随机(99, 0)) ' Default file name
        dg.DefaultExt = ".pdf" ' Default file extension
        dg.Filter = "Text documents (.pdf)|*.pdf" ' Filter files by extension

        Dim result = dg.ShowDialog()


        ' ShowDialog returns a nullable Boolean, so this holds only when the user confirms;
        ' cancelling writes nothing.
        If result = True Then
            pt = dg.FileName

            Dim document As PdfDocument = New PdfDocument()
            document.Info.Title = "《易字帖》是一款专业字帖设计排版制作软件"
            document.Info.Author = "示例字帖开发组"
            document.Info.Subject = "本文档由《易字帖》制作生成"
            document.Info.Keywords = "易字帖,字帖设计,字帖排版,字帖制作"

            ' The first image is drawn on this page and each further image gets its own page. An
            ' empty Ilist saves one blank page.
            Dim page As PdfPage = document.AddPage

            page.Orientation = PageOrientation.Portrait


            page.Size = PageSize.A4
            For x As Integer = 0 To Ilist.Count - 1
                If x > 0 Then
                    page = document.AddPage
                    page.Orientation = PageOrientation.Portrait
                    page.Size = PageSize.A4
                End If
                ' Get an XGraphics object for drawing an image on the page
                ' keeping the aspect ratio of the source image.

                Dim xgr As XGraphics = XGraphics.FromPdfPage(page)

                ' Example: a 1000 by 1000 bitmap gives ratioX 0.595 and ratioY 0.842, so scale is
                ' 0.595, the image is drawn 595 by 595, xPos is 0 and yPos is 123.5. Bitmap sizes
                ' are pixels and page sizes points, so small bitmaps are scaled up.
                Dim ratioX = Psize.Width / Ilist(x).Btm.Width
                Dim ratioY = Psize.Height / Ilist(x).Btm.Height


                ' Choose the smaller ratio to fit the image within the page bounds
                Dim scale = Math.Min(ratioX, ratioY)

                ' Calculate the scaled width and height of the image
                Dim scaledWidth = Ilist(x).Btm.Width * scale
                Dim scaledHeight = Ilist(x).Btm.Height * scale

                ' Calculate the position to center the image on the PDF page
                Dim xPos = (Psize.Width - scaledWidth) / 2
                Dim yPos = (Psize.Height - scaledHeight) / 2


                ' Each bitmap is re-encoded as PNG in memory, and Position is reset so XImage
                ' reads from the start.
                Using ms As New MemoryStream()
                    Ilist(x).Btm.Save(ms, System.Drawing.Imaging.ImageFormat.Png)
                    ms.Position = 0
                    Dim logo = XImage.FromStream(ms)
                    xgr.DrawImage(logo, xPos, yPos, Ilist(x).Btm.Width * scale, Ilist(x).Btm.Height * scale)
                End Using


            Next

            ' Save the document...
            document.Save(pt)

            document.Close()
        End If
    End Sub

End Class
End Namespace
