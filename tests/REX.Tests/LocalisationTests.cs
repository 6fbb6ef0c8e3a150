using Autodesk.Common.AResourcesControl;
using Xunit;

namespace REX.Tests
{
    // 008: the mapping of the engine's language codes to cultures and back.
    public class LocalisationTests
    {
        [Fact]
        public void LanguageCodesMapToCulturesAndBack()
        {
            Assert.Equal("pl-PL", Manager.GetCultureInfoName(48));
            Assert.Equal(48, Manager.GetLanguage("pl-PL"));
            // two codes share en-US: the first one wins on the way back
            Assert.Equal("en-US", Manager.GetCultureInfoName(6));
            Assert.Equal(1, Manager.GetLanguage("en-US"));
        }

        [Fact]
        public void UnknownCodesAndCulturesAreMarked()
        {
            Assert.Equal("", Manager.GetCultureInfoName(999));
            Assert.Equal(-1, Manager.GetLanguage("xx-XX"));
        }
    }
}
