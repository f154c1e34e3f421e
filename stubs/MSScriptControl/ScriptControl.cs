// Stand-in for the Windows COM script control (MSScriptControl): not to be had outside Windows.
// Only the members GPRSFrm calls; the expression is evaluated as JavaScript by Jint.
using Jint;

namespace MSScriptControl
{
    public interface ScriptControl
    {
        string Language { get; set; }

        object Eval(string Expression);
    }

    public class ScriptControlClass : ScriptControl
    {
        public string Language { get; set; }

        /// <summary>
        /// Evaluates the expression and returns its value as a .NET object (a number comes back as a double).
        /// </summary>
        public object Eval(string Expression)
        {
            return new Engine().Evaluate(Expression).ToObject();
        }
    }
}
