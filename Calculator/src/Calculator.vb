Partial Public Class Calculator
    Implements CalculationLib.ICalculator

End Class
