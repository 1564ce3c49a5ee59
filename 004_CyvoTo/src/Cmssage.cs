namespace CyvoTo
{
    public class Cmssage
    {
        private bool _Show;
        private string _Title;
        private string _Content;
        private int _TimeOut;
        private int _Comm;
    }
}
