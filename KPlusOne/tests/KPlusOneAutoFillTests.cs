/*
 * Tests for the auto-fill that turns mix and channel threshold readings into one result. Helpers
 * build readings and run them through IMatrixAutoFill; the facts expect any failing reading to
 * give an error, and readings missing a mix, channel or value to be skipped.
 */
using System.Collections.Generic;

using CalculationLib;
using CalculationLib.MatrixAutoFill;
using KPlusOne;
using Xunit;

public class KPlusOneAutoFillTests
{
    private static SourceValue Reading(string mix, string channel, ThreasholdResultValue? value)
    {
        return new SourceValue { MixName = mix, ChannelName = channel, Value = value };
    }

    private static ResultValue Make(params SourceValue[] readings)
    {
        IMatrixAutoFill autoFill = new KPlusOneAutoFill();
        return autoFill.MakeValue(new List<SourceValue>(readings));
    }

    [Fact]
    public void MakeValue_FailsOnAFailingReading_ElseOk()
    {
        // OutOfThreshold and Unknown must both fail the result, even beside an in-threshold
        // reading.
        foreach (ThreasholdResultValue failing in new[] { ThreasholdResultValue.OutOfThreshold, ThreasholdResultValue.Unknown })
        {
            ResultValue failure = Make(Reading("Mix1", "FAM", ThreasholdResultValue.InThreshold), Reading("Mix1", "HEX", failing));
            Assert.Equal("Failure", failure.Value);
            Assert.Equal(E_ResultCorrectnessType.Error, failure.Correctness);
        }

        ResultValue ok = Make(Reading("Mix1", "FAM", ThreasholdResultValue.InThreshold), Reading("Mix1", "HEX", ThreasholdResultValue.InThreshold));
        Assert.Equal("OK", ok.Value);
        Assert.Equal(E_ResultCorrectnessType.OK, ok.Correctness);
    }

    [Fact]
    public void MakeValue_IgnoresIncompleteReadings()
    {
        // An empty list gives OK, as does a lone reading with an empty mix, null channel or null
        // value, even with a failing value.
        Assert.Equal("OK", Make().Value);
        Assert.Equal("OK", Make(Reading("", "FAM", ThreasholdResultValue.OutOfThreshold)).Value);
        Assert.Equal("OK", Make(Reading("Mix1", null, ThreasholdResultValue.Unknown)).Value);
        Assert.Equal("OK", Make(Reading("Mix1", "FAM", null)).Value);
    }
}
