/*
 * Reduces a list of threshold results to one OK or Failure verdict for an enumeration test:
 * NeedValues offers the two labels, and MakeValue returns Failure as soon as any named
 * mix-and-channel result is Unknown or OutOfThreshold.
 */
using System.Collections.Generic;

using CalculationLib;
using CalculationLib.MatrixAutoFill;

namespace KPlusOne
{
    public class KPlusOneAutoFill : IMatrixAutoFill
    {
        private const string
            E_ValueOk = "OK",
            E_ValueFailure = "Failure";

        public bool IsForEnumTest
        {
            get
            {
                return true;
            }
        }

        public List<string> NeedValues
        {
            get
            {
                // A new list is built on each read, so callers can change it without affecting
                // later reads.
                List<string> res = new List<string>();
                res.Add(E_ValueOk);
                res.Add(E_ValueFailure);

                return res;
            }
        }

        public ResultValue MakeValue(List<CalculationLib.MatrixAutoFill.SourceValue> sourceValues)
        {
            // все проверки на OK выполняются выше, делается запрос есть ли ошибка
            foreach (CalculationLib.MatrixAutoFill.SourceValue sourceValue in sourceValues)
            {
                // Entries lacking a mix name, channel name or value are skipped rather than
                // treated as failures.
                if (!string.IsNullOrEmpty(sourceValue.MixName) && !string.IsNullOrEmpty(sourceValue.ChannelName) && sourceValue.Value.HasValue && (sourceValue.Value.Value == ThreasholdResultValue.Unknown || sourceValue.Value.Value == ThreasholdResultValue.OutOfThreshold))
                {
                    return new ResultValue(E_ValueFailure, null, E_ResultCorrectnessType.Error, "Error", "Ошибка");
                }
            }

            // Also reached when the list is empty.
            return new ResultValue(E_ValueOk, null, E_ResultCorrectnessType.OK, "", "");
        }
    }
}
