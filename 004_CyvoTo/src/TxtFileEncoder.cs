using Microsoft.JScript;
using Microsoft.JScript.Vsa;

namespace CyvoTo
{
    public class TxtFileEncoder
    {
    }
}
