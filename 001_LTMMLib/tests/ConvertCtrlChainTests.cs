namespace LTMMLib.Tests
{
    public class ConvertCtrlChainTests
    {
        /// <summary>
        /// Walks down from IltmmConvertCtrl as a caller holding it sees the chain: at each step the
        /// level must have exactly one direct base interface.
        /// </summary>
        private static Type Level(int depth)
        {
            Type level = typeof(IltmmConvertCtrl);
            for (int i = 0; i < depth; i++)
            {
                Type[] all = level.GetInterfaces();
                level = Assert.Single(all, b => !all.Any(o => o.GetInterfaces().Contains(b)));
            }
            return level;
        }

        /// <summary>
        /// A ComImport level carries its Guid; level 9, whose GUID is not known, is
        /// neither ComImport nor given a GUID.
        /// </summary>
        [Theory]
        [InlineData(0, "IltmmConvertCtrl", "00150BB6-B1BA-11CE-ABC6-F5B2E79D9E3F")]
        [InlineData(1, "IltmmConvertCtrl12", "00150BB0-B1BA-11CE-ABC6-F5B2E79D9E3F")]
        [InlineData(2, "IltmmConvertCtrl11", "00150BA4-B1BA-11CE-ABC6-F5B2E79D9E3F")]
        [InlineData(3, "IltmmConvertCtrl10", "00150BA0-B1BA-11CE-ABC6-F5B2E79D9E3F")]
        [InlineData(4, "IltmmConvertCtrl9", null)]
        [InlineData(5, "IltmmConvertCtrl8", "00150B98-B1BA-11CE-ABC6-F5B2E79D9E3F")]
        [InlineData(6, "IltmmConvertCtrl7", "00150B90-B1BA-11CE-ABC6-F5B2E79D9E3F")]
        [InlineData(7, "IltmmConvertCtrl6", "00150B86-B1BA-11CE-ABC6-F5B2E79D9E3F")]
        [InlineData(8, "IltmmConvertCtrl5", "00150B6C-B1BA-11CE-ABC6-F5B2E79D9E3F")]
        [InlineData(9, "IltmmConvertCtrl4", "00150B4E-B1BA-11CE-ABC6-F5B2E79D9E3F")]
        [InlineData(10, "IltmmConvertCtrl3", "00150B40-B1BA-11CE-ABC6-F5B2E79D9E3F")]
        [InlineData(11, "IltmmConvertCtrl2", "00150B34-B1BA-11CE-ABC6-F5B2E79D9E3F")]
        [InlineData(12, "IltmmConvertCtrl1", "00150B13-B1BA-11CE-ABC6-F5B2E79D9E3F")]
        public void IltmmConvertCtrlReachesEachLevelWithItsGuid(int depth, string name, string guid)
        {
            Type level = Level(depth);

            Assert.Equal("LTMMLib." + name, level.FullName);
            Assert.True(level.IsInterface);
            Assert.Equal(guid != null, level.IsImport);
            var attribute = (GuidAttribute)Attribute.GetCustomAttribute(level, typeof(GuidAttribute));
            Assert.Equal(guid, attribute?.Value, ignoreCase: true);
        }
    }
}
