using Microsoft.VisualBasic;
using System.Runtime.InteropServices;
using System;
using Microsoft.VisualBasic.CompilerServices;

namespace CyvoTo
{
    public class Profile
    {
        public delegate void ReIniEventHandler(string A, string s);

        /// <summary>
        /// 文件位置
        /// </summary>
        private string FileName;
        /// <summary>
        /// 片断名称
        /// </summary>
        private string _section;
        /// <summary>
        /// 关键词
        /// </summary>
        private string _key;
        /// <summary>
        /// KEY的值
        /// </summary>
        private string _Value;

        [DllImport("kernel32", EntryPoint = "GetPrivateProfileStringA", CharSet = CharSet.Ansi, SetLastError = true, ExactSpelling = true)]
        private static extern long GetPrivateProfileString([MarshalAs(UnmanagedType.VBByRefStr)] ref string lpApplicationName, [MarshalAs(UnmanagedType.VBByRefStr)] ref string lpKeyName, [MarshalAs(UnmanagedType.VBByRefStr)] ref string lpDefault, [MarshalAs(UnmanagedType.VBByRefStr)] ref string lpReturnedString, int nSize, [MarshalAs(UnmanagedType.VBByRefStr)] ref string lpFileName);
        [DllImport("kernel32", EntryPoint = "GetWindowsDirectoryA", CharSet = CharSet.Ansi, SetLastError = true, ExactSpelling = true)]
        private static extern long GetWindowsDirectory([MarshalAs(UnmanagedType.VBByRefStr)] ref string lpBuffer, long nSize);
        [DllImport("kernel32", EntryPoint = "WritePrivateProfileStringA", CharSet = CharSet.Ansi, SetLastError = true, ExactSpelling = true)]
        private static extern long WritePrivateProfileString([MarshalAs(UnmanagedType.VBByRefStr)] ref string lpApplicationName, [MarshalAs(UnmanagedType.VBByRefStr)] ref string lpKeyName, [MarshalAs(UnmanagedType.VBByRefStr)] ref string lpString, [MarshalAs(UnmanagedType.VBByRefStr)] ref string lplFilename);

        public string isection
        {
            get { return _section; }
            set { _section = value; }
        }

        public string iKey
        {
            get { return _key; }
            set { _key = value; }
        }

        public string iValue
        {
            get { return _Value; }
            set { _Value = value; }
        }

        public event ReIniEventHandler ReIni;
        public Profile()
        {
            FileName = "";
        }

        public Profile(string f)
        {
            FileName = "";
            FileName = f;
            Text t = new Text(f);
            t.CreatFile();
        }

        public void WriteIni()
        {
            WriteOneString(_section, _key, _Value, FileName);
            if (ReIni != null)
                ReIni("Write", "ok");
        }

        public void ReadIni()
        {
            if (ReIni != null)
                ReIni(_section + "_" + _key, ReadOneString(_section, _key, FileName));
        }


        /// <summary>
        /// 写入一条数据
        /// </summary>
        /// <param name="section">数据名称</param>
        /// <param name="key">字段名称</param>
        /// <param name="value">内容</param>
        private long WriteOneString(string section, string key, string value, string filename)
        {
            long re;
            String s = new string(' ', 1000);
            s = value + "\0";
            re = ((WritePrivateProfileString(ref section, ref key, ref s, ref filename) != 0) ? 1 : 0) * -1;
            return re;
        }

        private string ReadOneString(string section, string key, string Filename)
        {
            string re;
            int s;

            string buf = new string(' ', 1000);
            string Default = "";

            GetPrivateProfileString(ref section, ref key, ref Default, ref buf, 1000, ref Filename);
            s = Strings.InStr(buf, "\0", CompareMethod.Binary);

            re = Strings.Trim(Strings.Left(buf, s - 1));
            return re;
        }
    }
}
