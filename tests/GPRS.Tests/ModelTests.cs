/*
 * Checks that Model.JZNUM reads "0" after being set to an empty string and otherwise returns the
 * text that was set.
 */
using GPRS;
using Xunit;

namespace GPRS.Tests
{
    public class ModelTests
    {
        [Fact]
        public void JznumTurnsEmptyIntoZeroAndKeepsOtherText()
        {
            Model m = new Model();
            m.JZNUM = "";
            Assert.Equal("0", m.JZNUM);
            m.JZNUM = "3";
            Assert.Equal("3", m.JZNUM);
        }
    }
}
