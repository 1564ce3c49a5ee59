using System;
using System.Collections.Generic;
using Microsoft.VisualBasic;
using Microsoft.VisualBasic.CompilerServices;

namespace CyvoTo
{
    public class Verify
    {
        public delegate void reVipEventHandler(bool v, bool u);
        public delegate void ReOverEventHandler(int d);
        public event reVipEventHandler reVip;
        public event ReOverEventHandler ReOver;
        private string UnionF;
        private string Uid;
        private string Cid;
        private bool Union;
        private bool Vip;
        public Verify()
        {
            UnionF = AppDomain.CurrentDomain.BaseDirectory + "\\ClipId.dll";
            Uid = "";
            Cid = "Fenmetra";
            Union = false;
            Vip = false;
            Uid = Strings.UCase(Strings.Trim(new CyvoTo.id().GetId()));
            Cid = Strings.UCase(Strings.Trim(Conversions.ToString(new MyDes(Uid, UnionF).ReadStrFn())));
        }
        public Verify(string u, string f)
        {
            UnionF = AppDomain.CurrentDomain.BaseDirectory + "\\ClipId.dll";
            Uid = "";
            Cid = "Fenmetra";
            Union = false;
            Vip = false;
            Uid = u;
            UnionF = f;
        }
        private object GetClipid()
        {
            MyDes d = new MyDes(Uid, UnionF);
            return d.ReadStrFn();
        }

        public void Vali()
        {
            if (Operators.CompareString(Cid, Uid, false) == 0)
            {
                isVip();
            }
            else if (Operators.CompareString(Cid, "DA29575F137BE62B", false) == 0)
            {
                Post_InsertNew(1);
            }
            else
            {
                Post_InsertNew(0);
            }
        }

        public void  OverDay() 
        {
             List<KeyValuePair<string, string>> Parameters = new List<KeyValuePair<string, string>>();
       
            Parameters.Add(new KeyValuePair<string, string>("CMD","Over"));
            Parameters.Add(new KeyValuePair<string, string>("Uid", Uid));
          

 
             CyvoTo.Chat cPost = new CyvoTo.Chat("http://license.example/MacHandler.ashx?tmp=" + this.UcNum(2), Parameters);
            cPost.ReGet += new Chat.ReGetEventHandler(cPost_ReGet);
             cPost.sendMsg();

        }
        private void isVip()
        {
            List<KeyValuePair<string, string>> Parameters = new List<KeyValuePair<string, string>>();
            Parameters.Add(new KeyValuePair<string, string>("CMD", "IsVip"));
            Parameters.Add(new KeyValuePair<string, string>("Uid", Uid));
          

  
            CyvoTo.Chat cPost = new CyvoTo.Chat("http://license.example/MacHandler.ashx?tmp=" + this.UcNum(2), Parameters);
            cPost.ReGet += new Chat.ReGetEventHandler(cPost_ReGet);
            cPost.sendMsg();
        }

        private void Post_InsertNew(int I)
        {
            List<KeyValuePair<string, string>> Parameters = new List<KeyValuePair<string, string>>();
            Parameters.Add(new KeyValuePair<string, string>("CMD", "InMac"));
            Parameters.Add(new KeyValuePair<string, string>("Uid", Uid));
            Parameters.Add(new KeyValuePair<string, string>("Cid", Cid));
            Parameters.Add(new KeyValuePair<string, string>("UC", Conversions.ToString(UcNum(I))));
            CyvoTo.Chat cPost = new CyvoTo.Chat("http://license.example/MacHandler.ashx?tmp=" + this.UcNum(2), Parameters);
            cPost.ReGet += new Chat.ReGetEventHandler(cPost_ReGet);
            cPost.sendMsg();
        }

        private void cPost_ReGet(string S)
        {
            reVipEventHandler r = this.reVip;
            if (Operators.CompareString(S, "InsertOk", false) == 0)
            {
                if (r != null) r(false, false);
                MyDes d = new MyDes(this.Uid, this.UnionF);
                d.WriteStr();
            }
            else if (Operators.CompareString(S, "isUnion", false) == 0)
            {
                if (r != null) r(false, true);
                MyDes d2 = new MyDes(this.Uid, this.UnionF);
                d2.WriteStr();
            }
            else if (Operators.CompareString(S, "IsInSql", false) == 0)
            {
                this.isVip();
            }
            else if (Operators.CompareString(S, "isVip", false) == 0)
            {
                if (r != null) r(true, true);
            }
            else if (Operators.CompareString(S, "NoVip", false) == 0)
            {
                if (r != null) r(false, false);
            }
            else if (Operators.CompareString(Strings.Left(S, 4), "Over", false) == 0)
            {
                int L = (int)Math.Round(Conversions.ToDouble(S.Replace("Over", "")) + 0.0);
                ReOverEventHandler o= this.ReOver;
                if (o != null) o(L);
                System.Threading.Thread.Sleep(180000);
                this.OverDay();
            }
            else
            {
                if (r != null) r(false, false);
            }
        }
        private object UcNum(int i)
        {
            int r = new Random().Next(100000, 999999);
            int n = 0;
            if (i == 0)
            {
                if ((r % 2) == 0)
                {
                    n = r;
                }
                else
                {
                    n = r + 1;
                }
            }
            else if ((r % 2) == 0)
            {
                n = r + 1;
            }
            else
            {
                n = r;
            }
            return n;
        }
    }
}
