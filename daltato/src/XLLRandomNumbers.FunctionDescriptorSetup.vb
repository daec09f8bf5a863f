Imports AddinExpress.MSO
Imports Excel = Microsoft.Office.Interop.Excel
Imports Extreme.Statistics


Partial Public Class XLLRandomNumbers
    Inherits AddinExpress.MSO.ADXXLLModule

    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(XLLRandomNumbers))
        Me.AdxExcelFunctionCategory = New AddinExpress.MSO.ADXExcelFunctionCategory(Me.components)
        Me.AdxExcelFunctionDescriptor1 = New AddinExpress.MSO.ADXExcelFunctionDescriptor(Me.components)
        Me.AdxExcelParameterDescriptor1 = New AddinExpress.MSO.ADXExcelParameterDescriptor(Me.components)
        Me.AdxExcelParameterDescriptor2 = New AddinExpress.MSO.ADXExcelParameterDescriptor(Me.components)
        Me.AdxExcelFunctionDescriptor2 = New AddinExpress.MSO.ADXExcelFunctionDescriptor(Me.components)
        Me.AdxExcelParameterDescriptor3 = New AddinExpress.MSO.ADXExcelParameterDescriptor(Me.components)
        Me.AdxExcelParameterDescriptor4 = New AddinExpress.MSO.ADXExcelParameterDescriptor(Me.components)
        Me.AdxExcelFunctionDescriptor3 = New AddinExpress.MSO.ADXExcelFunctionDescriptor(Me.components)
        Me.AdxExcelParameterDescriptor5 = New AddinExpress.MSO.ADXExcelParameterDescriptor(Me.components)
        Me.AdxExcelParameterDescriptor6 = New AddinExpress.MSO.ADXExcelParameterDescriptor(Me.components)
        Me.AdxExcelFunctionDescriptor4 = New AddinExpress.MSO.ADXExcelFunctionDescriptor(Me.components)
        Me.AdxExcelParameterDescriptor9 = New AddinExpress.MSO.ADXExcelParameterDescriptor(Me.components)
        Me.AdxExcelParameterDescriptor7 = New AddinExpress.MSO.ADXExcelParameterDescriptor(Me.components)
        Me.AdxExcelParameterDescriptor8 = New AddinExpress.MSO.ADXExcelParameterDescriptor(Me.components)
        Me.AdxExcelFunctionDescriptor5 = New AddinExpress.MSO.ADXExcelFunctionDescriptor(Me.components)
        Me.AdxExcelParameterDescriptor10 = New AddinExpress.MSO.ADXExcelParameterDescriptor(Me.components)
        Me.AdxExcelParameterDescriptor11 = New AddinExpress.MSO.ADXExcelParameterDescriptor(Me.components)
        Me.AdxExcelFunctionDescriptor6 = New AddinExpress.MSO.ADXExcelFunctionDescriptor(Me.components)
        Me.AdxExcelParameterDescriptor12 = New AddinExpress.MSO.ADXExcelParameterDescriptor(Me.components)
        Me.AdxExcelFunctionDescriptor7 = New AddinExpress.MSO.ADXExcelFunctionDescriptor(Me.components)
        Me.AdxExcelParameterDescriptor13 = New AddinExpress.MSO.ADXExcelParameterDescriptor(Me.components)
        Me.AdxExcelParameterDescriptor14 = New AddinExpress.MSO.ADXExcelParameterDescriptor(Me.components)
        Me.AdxExcelFunctionDescriptor8 = New AddinExpress.MSO.ADXExcelFunctionDescriptor(Me.components)
        Me.AdxExcelParameterDescriptor15 = New AddinExpress.MSO.ADXExcelParameterDescriptor(Me.components)
        Me.AdxExcelFunctionDescriptor9 = New AddinExpress.MSO.ADXExcelFunctionDescriptor(Me.components)
        Me.AdxExcelParameterDescriptor16 = New AddinExpress.MSO.ADXExcelParameterDescriptor(Me.components)
        Me.AdxExcelParameterDescriptor17 = New AddinExpress.MSO.ADXExcelParameterDescriptor(Me.components)
        Me.AdxExcelFunctionDescriptor12 = New AddinExpress.MSO.ADXExcelFunctionDescriptor(Me.components)
        Me.AdxExcelParameterDescriptor21 = New AddinExpress.MSO.ADXExcelParameterDescriptor(Me.components)
        Me.AdxExcelParameterDescriptor22 = New AddinExpress.MSO.ADXExcelParameterDescriptor(Me.components)
        Me.AdxExcelParameterDescriptor23 = New AddinExpress.MSO.ADXExcelParameterDescriptor(Me.components)
        Me.AdxExcelFunctionDescriptor13 = New AddinExpress.MSO.ADXExcelFunctionDescriptor(Me.components)
        Me.AdxExcelParameterDescriptor24 = New AddinExpress.MSO.ADXExcelParameterDescriptor(Me.components)
        Me.AdxExcelFunctionDescriptor14 = New AddinExpress.MSO.ADXExcelFunctionDescriptor(Me.components)
        Me.AdxExcelParameterDescriptor25 = New AddinExpress.MSO.ADXExcelParameterDescriptor(Me.components)
        Me.AdxExcelParameterDescriptor26 = New AddinExpress.MSO.ADXExcelParameterDescriptor(Me.components)
        Me.AdxExcelFunctionDescriptor15 = New AddinExpress.MSO.ADXExcelFunctionDescriptor(Me.components)
        Me.AdxExcelParameterDescriptor27 = New AddinExpress.MSO.ADXExcelParameterDescriptor(Me.components)
        Me.AdxExcelParameterDescriptor28 = New AddinExpress.MSO.ADXExcelParameterDescriptor(Me.components)
        Me.AdxExcelFunctionDescriptor16 = New AddinExpress.MSO.ADXExcelFunctionDescriptor(Me.components)
        Me.AdxExcelParameterDescriptor29 = New AddinExpress.MSO.ADXExcelParameterDescriptor(Me.components)
        Me.AdxExcelParameterDescriptor30 = New AddinExpress.MSO.ADXExcelParameterDescriptor(Me.components)
        Me.AdxExcelParameterDescriptor31 = New AddinExpress.MSO.ADXExcelParameterDescriptor(Me.components)
        Me.AdxExcelFunctionDescriptor17 = New AddinExpress.MSO.ADXExcelFunctionDescriptor(Me.components)
        Me.AdxExcelParameterDescriptor32 = New AddinExpress.MSO.ADXExcelParameterDescriptor(Me.components)
        Me.AdxExcelParameterDescriptor33 = New AddinExpress.MSO.ADXExcelParameterDescriptor(Me.components)
        Me.AdxExcelParameterDescriptor34 = New AddinExpress.MSO.ADXExcelParameterDescriptor(Me.components)
        Me.AdxExcelFunctionDescriptor19 = New AddinExpress.MSO.ADXExcelFunctionDescriptor(Me.components)
        Me.AdxExcelParameterDescriptor38 = New AddinExpress.MSO.ADXExcelParameterDescriptor(Me.components)
        Me.AdxExcelFunctionDescriptor10 = New AddinExpress.MSO.ADXExcelFunctionDescriptor(Me.components)
        Me.AdxExcelParameterDescriptor18 = New AddinExpress.MSO.ADXExcelParameterDescriptor(Me.components)
        Me.AdxExcelParameterDescriptor19 = New AddinExpress.MSO.ADXExcelParameterDescriptor(Me.components)
        Me.AdxExcelFunctionDescriptor11 = New AddinExpress.MSO.ADXExcelFunctionDescriptor(Me.components)
        Me.AdxExcelParameterDescriptor20 = New AddinExpress.MSO.ADXExcelParameterDescriptor(Me.components)
        Me.AdxExcelFunctionDescriptor18 = New AddinExpress.MSO.ADXExcelFunctionDescriptor(Me.components)
        Me.AdxExcelParameterDescriptor35 = New AddinExpress.MSO.ADXExcelParameterDescriptor(Me.components)
        Me.AdxExcelParameterDescriptor36 = New AddinExpress.MSO.ADXExcelParameterDescriptor(Me.components)
        Me.AdxExcelParameterDescriptor37 = New AddinExpress.MSO.ADXExcelParameterDescriptor(Me.components)
        Me.AdxExcelFunctionDescriptor20 = New AddinExpress.MSO.ADXExcelFunctionDescriptor(Me.components)
        Me.AdxExcelParameterDescriptor39 = New AddinExpress.MSO.ADXExcelParameterDescriptor(Me.components)
        Me.AdxExcelParameterDescriptor40 = New AddinExpress.MSO.ADXExcelParameterDescriptor(Me.components)
        Me.AdxExcelParameterDescriptor41 = New AddinExpress.MSO.ADXExcelParameterDescriptor(Me.components)
        Me.AdxExcelFunctionDescriptor21 = New AddinExpress.MSO.ADXExcelFunctionDescriptor(Me.components)
        Me.AdxExcelParameterDescriptor43 = New AddinExpress.MSO.ADXExcelParameterDescriptor(Me.components)
        Me.AdxExcelParameterDescriptor44 = New AddinExpress.MSO.ADXExcelParameterDescriptor(Me.components)
        Me.AdxExcelFunctionDescriptor22 = New AddinExpress.MSO.ADXExcelFunctionDescriptor(Me.components)
        Me.AdxExcelParameterDescriptor42 = New AddinExpress.MSO.ADXExcelParameterDescriptor(Me.components)
        Me.AdxExcelFunctionDescriptor23 = New AddinExpress.MSO.ADXExcelFunctionDescriptor(Me.components)
        Me.AdxExcelParameterDescriptor45 = New AddinExpress.MSO.ADXExcelParameterDescriptor(Me.components)
        Me.AdxExcelParameterDescriptor46 = New AddinExpress.MSO.ADXExcelParameterDescriptor(Me.components)
        Me.AdxExcelFunctionDescriptor24 = New AddinExpress.MSO.ADXExcelFunctionDescriptor(Me.components)
        Me.AdxExcelParameterDescriptor47 = New AddinExpress.MSO.ADXExcelParameterDescriptor(Me.components)
        Me.AdxExcelParameterDescriptor48 = New AddinExpress.MSO.ADXExcelParameterDescriptor(Me.components)
        Me.AdxExcelFunctionDescriptor25 = New AddinExpress.MSO.ADXExcelFunctionDescriptor(Me.components)
        Me.AdxExcelParameterDescriptor49 = New AddinExpress.MSO.ADXExcelParameterDescriptor(Me.components)
        Me.AdxExcelParameterDescriptor50 = New AddinExpress.MSO.ADXExcelParameterDescriptor(Me.components)
        Me.AdxExcelParameterDescriptor51 = New AddinExpress.MSO.ADXExcelParameterDescriptor(Me.components)
        Me.AdxExcelFunctionDescriptor26 = New AddinExpress.MSO.ADXExcelFunctionDescriptor(Me.components)
        Me.AdxExcelParameterDescriptor52 = New AddinExpress.MSO.ADXExcelParameterDescriptor(Me.components)
        Me.AdxExcelParameterDescriptor53 = New AddinExpress.MSO.ADXExcelParameterDescriptor(Me.components)
        Me.AdxExcelFunctionDescriptor27 = New AddinExpress.MSO.ADXExcelFunctionDescriptor(Me.components)
        Me.AdxExcelParameterDescriptor54 = New AddinExpress.MSO.ADXExcelParameterDescriptor(Me.components)
        Me.AdxExcelParameterDescriptor55 = New AddinExpress.MSO.ADXExcelParameterDescriptor(Me.components)
        Me.AdxExcelFunctionDescriptor28 = New AddinExpress.MSO.ADXExcelFunctionDescriptor(Me.components)
        Me.AdxExcelParameterDescriptor56 = New AddinExpress.MSO.ADXExcelParameterDescriptor(Me.components)
        Me.AdxExcelFunctionDescriptor29 = New AddinExpress.MSO.ADXExcelFunctionDescriptor(Me.components)
        Me.AdxExcelParameterDescriptor57 = New AddinExpress.MSO.ADXExcelParameterDescriptor(Me.components)
        Me.AdxExcelFunctionDescriptor30 = New AddinExpress.MSO.ADXExcelFunctionDescriptor(Me.components)
        Me.AdxExcelParameterDescriptor58 = New AddinExpress.MSO.ADXExcelParameterDescriptor(Me.components)
        Me.AdxExcelFunctionDescriptor31 = New AddinExpress.MSO.ADXExcelFunctionDescriptor(Me.components)
        Me.AdxExcelParameterDescriptor59 = New AddinExpress.MSO.ADXExcelParameterDescriptor(Me.components)
        Me.AdxExcelParameterDescriptor60 = New AddinExpress.MSO.ADXExcelParameterDescriptor(Me.components)
        Me.AdxExcelParameterDescriptor61 = New AddinExpress.MSO.ADXExcelParameterDescriptor(Me.components)
        Me.AdxExcelFunctionDescriptor32 = New AddinExpress.MSO.ADXExcelFunctionDescriptor(Me.components)
        Me.AdxExcelParameterDescriptor62 = New AddinExpress.MSO.ADXExcelParameterDescriptor(Me.components)
        Me.AdxExcelFunctionDescriptor33 = New AddinExpress.MSO.ADXExcelFunctionDescriptor(Me.components)
        Me.AdxExcelParameterDescriptor63 = New AddinExpress.MSO.ADXExcelParameterDescriptor(Me.components)
        Me.AdxExcelParameterDescriptor64 = New AddinExpress.MSO.ADXExcelParameterDescriptor(Me.components)
        Me.AdxExcelParameterDescriptor65 = New AddinExpress.MSO.ADXExcelParameterDescriptor(Me.components)
        '
        'AdxExcelFunctionCategory
        '
        Me.AdxExcelFunctionCategory.CategoryName = "Monte Carlo"
        Me.AdxExcelFunctionCategory.FunctionDescriptors.Add(Me.AdxExcelFunctionDescriptor1)
        Me.AdxExcelFunctionCategory.FunctionDescriptors.Add(Me.AdxExcelFunctionDescriptor2)
        Me.AdxExcelFunctionCategory.FunctionDescriptors.Add(Me.AdxExcelFunctionDescriptor3)
        Me.AdxExcelFunctionCategory.FunctionDescriptors.Add(Me.AdxExcelFunctionDescriptor4)
        Me.AdxExcelFunctionCategory.FunctionDescriptors.Add(Me.AdxExcelFunctionDescriptor5)
        Me.AdxExcelFunctionCategory.FunctionDescriptors.Add(Me.AdxExcelFunctionDescriptor6)
        Me.AdxExcelFunctionCategory.FunctionDescriptors.Add(Me.AdxExcelFunctionDescriptor7)
        Me.AdxExcelFunctionCategory.FunctionDescriptors.Add(Me.AdxExcelFunctionDescriptor8)
        Me.AdxExcelFunctionCategory.FunctionDescriptors.Add(Me.AdxExcelFunctionDescriptor9)
        Me.AdxExcelFunctionCategory.FunctionDescriptors.Add(Me.AdxExcelFunctionDescriptor12)
        Me.AdxExcelFunctionCategory.FunctionDescriptors.Add(Me.AdxExcelFunctionDescriptor13)
        Me.AdxExcelFunctionCategory.FunctionDescriptors.Add(Me.AdxExcelFunctionDescriptor14)
        Me.AdxExcelFunctionCategory.FunctionDescriptors.Add(Me.AdxExcelFunctionDescriptor15)
        Me.AdxExcelFunctionCategory.FunctionDescriptors.Add(Me.AdxExcelFunctionDescriptor16)
        Me.AdxExcelFunctionCategory.FunctionDescriptors.Add(Me.AdxExcelFunctionDescriptor17)
        Me.AdxExcelFunctionCategory.FunctionDescriptors.Add(Me.AdxExcelFunctionDescriptor19)
        Me.AdxExcelFunctionCategory.FunctionDescriptors.Add(Me.AdxExcelFunctionDescriptor10)
        Me.AdxExcelFunctionCategory.FunctionDescriptors.Add(Me.AdxExcelFunctionDescriptor11)
        Me.AdxExcelFunctionCategory.FunctionDescriptors.Add(Me.AdxExcelFunctionDescriptor18)
        Me.AdxExcelFunctionCategory.FunctionDescriptors.Add(Me.AdxExcelFunctionDescriptor20)
        Me.AdxExcelFunctionCategory.FunctionDescriptors.Add(Me.AdxExcelFunctionDescriptor21)
        Me.AdxExcelFunctionCategory.FunctionDescriptors.Add(Me.AdxExcelFunctionDescriptor22)
        Me.AdxExcelFunctionCategory.FunctionDescriptors.Add(Me.AdxExcelFunctionDescriptor23)
        Me.AdxExcelFunctionCategory.FunctionDescriptors.Add(Me.AdxExcelFunctionDescriptor24)
        Me.AdxExcelFunctionCategory.FunctionDescriptors.Add(Me.AdxExcelFunctionDescriptor25)
        Me.AdxExcelFunctionCategory.FunctionDescriptors.Add(Me.AdxExcelFunctionDescriptor26)
        Me.AdxExcelFunctionCategory.FunctionDescriptors.Add(Me.AdxExcelFunctionDescriptor27)
        Me.AdxExcelFunctionCategory.FunctionDescriptors.Add(Me.AdxExcelFunctionDescriptor28)
        Me.AdxExcelFunctionCategory.FunctionDescriptors.Add(Me.AdxExcelFunctionDescriptor29)
        Me.AdxExcelFunctionCategory.FunctionDescriptors.Add(Me.AdxExcelFunctionDescriptor30)
        Me.AdxExcelFunctionCategory.FunctionDescriptors.Add(Me.AdxExcelFunctionDescriptor31)
        Me.AdxExcelFunctionCategory.FunctionDescriptors.Add(Me.AdxExcelFunctionDescriptor32)
        Me.AdxExcelFunctionCategory.FunctionDescriptors.Add(Me.AdxExcelFunctionDescriptor33)
        '
        'AdxExcelFunctionDescriptor1
        '
        Me.AdxExcelFunctionDescriptor1.Description = "Generates random data from a uniform distribution. Use to model data that range o" & _
    "ver an interval of equally likely values."
        Me.AdxExcelFunctionDescriptor1.FunctionName = "UNIFORMRAND"
        Me.AdxExcelFunctionDescriptor1.IsVolatile = True
        Me.AdxExcelFunctionDescriptor1.ParameterDescriptors.Add(Me.AdxExcelParameterDescriptor1)
        Me.AdxExcelFunctionDescriptor1.ParameterDescriptors.Add(Me.AdxExcelParameterDescriptor2)
        '
        'AdxExcelParameterDescriptor1
        '
        Me.AdxExcelParameterDescriptor1.Description = "Enter a number to define the minimum value for the uniform distribution."
        Me.AdxExcelParameterDescriptor1.ParameterName = "Min"
        '
        'AdxExcelParameterDescriptor2
        '
        Me.AdxExcelParameterDescriptor2.Description = "Enter a number to define the maximum value for the uniform distribution"
        Me.AdxExcelParameterDescriptor2.ParameterName = "Max"
        '
        'AdxExcelFunctionDescriptor2
        '
        Me.AdxExcelFunctionDescriptor2.Description = "Generates random data from a normal distribution. Use when data follow a bell-sha" & _
    "ped curve."
        Me.AdxExcelFunctionDescriptor2.FunctionName = "NORMALRAND"
        Me.AdxExcelFunctionDescriptor2.IsVolatile = True
        Me.AdxExcelFunctionDescriptor2.ParameterDescriptors.Add(Me.AdxExcelParameterDescriptor3)
        Me.AdxExcelFunctionDescriptor2.ParameterDescriptors.Add(Me.AdxExcelParameterDescriptor4)
        '
        'AdxExcelParameterDescriptor3
        '
        Me.AdxExcelParameterDescriptor3.Description = "Enter the mean value you want to use as the center of the normal distribution."
        Me.AdxExcelParameterDescriptor3.ParameterName = "Mean"
        '
        'AdxExcelParameterDescriptor4
        '
        Me.AdxExcelParameterDescriptor4.Description = "Enter the standard deviation value you want to define the normal distribution"
        Me.AdxExcelParameterDescriptor4.ParameterName = "StDev"
        '
        'AdxExcelFunctionDescriptor3
        '
        Me.AdxExcelFunctionDescriptor3.Description = resources.GetString("AdxExcelFunctionDescriptor3.Description")
        Me.AdxExcelFunctionDescriptor3.FunctionName = "EXPONENTIALRAND"
        Me.AdxExcelFunctionDescriptor3.IsVolatile = True
        Me.AdxExcelFunctionDescriptor3.ParameterDescriptors.Add(Me.AdxExcelParameterDescriptor5)
        Me.AdxExcelFunctionDescriptor3.ParameterDescriptors.Add(Me.AdxExcelParameterDescriptor6)
        '
        'AdxExcelParameterDescriptor5
        '
        Me.AdxExcelParameterDescriptor5.Description = "Enter a scale value to define the exponential distribution. The scale parameter e" & _
    "quals the mean, when the threshold parameter equals 0."
        Me.AdxExcelParameterDescriptor5.ParameterName = "Scale"
        '
        'AdxExcelParameterDescriptor6
        '
        Me.AdxExcelParameterDescriptor6.Description = "Enter a threshold to define the exponential distribution"
        Me.AdxExcelParameterDescriptor6.ParameterName = "Threshold"
        '
        'AdxExcelFunctionDescriptor4
        '
        Me.AdxExcelFunctionDescriptor4.Description = "Generates random data from a loglogistic distribution. The loglogistic distributio" & _
    "n is often used in biostatistics to model survival probabilities."
        Me.AdxExcelFunctionDescriptor4.FunctionName = "LOGLOGISTICRAND"
        Me.AdxExcelFunctionDescriptor4.IsVolatile = True
        Me.AdxExcelFunctionDescriptor4.ParameterDescriptors.Add(Me.AdxExcelParameterDescriptor9)
        Me.AdxExcelFunctionDescriptor4.ParameterDescriptors.Add(Me.AdxExcelParameterDescriptor7)
        Me.AdxExcelFunctionDescriptor4.ParameterDescriptors.Add(Me.AdxExcelParameterDescriptor8)
        '
        'AdxExcelParameterDescriptor9
        '
        Me.AdxExcelParameterDescriptor9.Description = "Enter a location to define the loglogistic distribution."
        Me.AdxExcelParameterDescriptor9.ParameterName = "Location"
        '
        'AdxExcelParameterDescriptor7
        '
        Me.AdxExcelParameterDescriptor7.Description = "Enter a scale to define the loglogistic distribution."
        Me.AdxExcelParameterDescriptor7.ParameterName = "Scale"
        '
        'AdxExcelParameterDescriptor8
        '
        Me.AdxExcelParameterDescriptor8.Description = "Enter a scale to define the loglogistic distribution"
        Me.AdxExcelParameterDescriptor8.ParameterName = "Shape"
        '
        'AdxExcelFunctionDescriptor5
        '
        Me.AdxExcelFunctionDescriptor5.Description = "Generates random data from a logistic distribution. The logistic distribution is u" & _
    "sed to model binary responses."
        Me.AdxExcelFunctionDescriptor5.FunctionName = "LOGISTICRAND"
        Me.AdxExcelFunctionDescriptor5.IsVolatile = True
        Me.AdxExcelFunctionDescriptor5.ParameterDescriptors.Add(Me.AdxExcelParameterDescriptor10)
        Me.AdxExcelFunctionDescriptor5.ParameterDescriptors.Add(Me.AdxExcelParameterDescriptor11)
        '
        'AdxExcelParameterDescriptor10
        '
        Me.AdxExcelParameterDescriptor10.Description = "Enter a number for the location you want to define the logistic distribution."
        Me.AdxExcelParameterDescriptor10.ParameterName = "Location"
        '
        'AdxExcelParameterDescriptor11
        '
        Me.AdxExcelParameterDescriptor11.Description = "Enter a number for the scale you want to define the logistic distribution"
        Me.AdxExcelParameterDescriptor11.ParameterName = "Scale"
        '
        'AdxExcelFunctionDescriptor6
        '
        Me.AdxExcelFunctionDescriptor6.Description = "Generates random data from a chi-square distribution. Use when random variables ar" & _
    "e greater than 0."
        Me.AdxExcelFunctionDescriptor6.FunctionName = "CHISQUARERAND"
        Me.AdxExcelFunctionDescriptor6.IsVolatile = True
        Me.AdxExcelFunctionDescriptor6.ParameterDescriptors.Add(Me.AdxExcelParameterDescriptor12)
        '
        'AdxExcelParameterDescriptor12
        '
        Me.AdxExcelParameterDescriptor12.Description = "Enter the number of degrees of freedom you want to define the chi-square distribut" & _
    "ion"
        Me.AdxExcelParameterDescriptor12.ParameterName = "DF"
        '
        'AdxExcelFunctionDescriptor7
        '
        Me.AdxExcelFunctionDescriptor7.Description = "Generates random data from a discrete uniform distribution that ranges from the mi" & _
    "nimum to the maximum integer value specified. Each integer in the range has equal" & _
    " probability."
        Me.AdxExcelFunctionDescriptor7.FunctionName = "DISCRETEUNIFORMRAND"
        Me.AdxExcelFunctionDescriptor7.IsVolatile = True
        Me.AdxExcelFunctionDescriptor7.ParameterDescriptors.Add(Me.AdxExcelParameterDescriptor13)
        Me.AdxExcelFunctionDescriptor7.ParameterDescriptors.Add(Me.AdxExcelParameterDescriptor14)
        '
        'AdxExcelParameterDescriptor13
        '
        Me.AdxExcelParameterDescriptor13.Description = "Enter an integer to define the minimum integer for the discrete uniform distributi" & _
    "on."
        Me.AdxExcelParameterDescriptor13.ParameterName = "Min"
        '
        'AdxExcelParameterDescriptor14
        '
        Me.AdxExcelParameterDescriptor14.Description = "Enter an integer to define the minimum integer for the discrete uniform distributi" & _
    "on"
        Me.AdxExcelParameterDescriptor14.ParameterName = "Max"
        '
        'AdxExcelFunctionDescriptor8
        '
        Me.AdxExcelFunctionDescriptor8.Description = resources.GetString("AdxExcelFunctionDescriptor8.Description")
        Me.AdxExcelFunctionDescriptor8.FunctionName = "BERNOUILLIRAND"
        Me.AdxExcelFunctionDescriptor8.IsVolatile = True
        Me.AdxExcelFunctionDescriptor8.ParameterDescriptors.Add(Me.AdxExcelParameterDescriptor15)
        '
        'AdxExcelParameterDescriptor15
        '
        Me.AdxExcelParameterDescriptor15.Description = "Enter a number between 0 and 1 for the event probability, which will be used to d" & _
    "efine the Bernoulli distribution"
        Me.AdxExcelParameterDescriptor15.ParameterName = "Probability"
        '
        'AdxExcelFunctionDescriptor9
        '
        Me.AdxExcelFunctionDescriptor9.Description = resources.GetString("AdxExcelFunctionDescriptor9.Description")
        Me.AdxExcelFunctionDescriptor9.FunctionName = "BINOMIALRAND"
        Me.AdxExcelFunctionDescriptor9.IsVolatile = True
        Me.AdxExcelFunctionDescriptor9.ParameterDescriptors.Add(Me.AdxExcelParameterDescriptor16)
        Me.AdxExcelFunctionDescriptor9.ParameterDescriptors.Add(Me.AdxExcelParameterDescriptor17)
        '
        'AdxExcelParameterDescriptor16
        '
        Me.AdxExcelParameterDescriptor16.Description = "Enter the number of trials you want to define the binomial distribution."
        Me.AdxExcelParameterDescriptor16.ParameterName = "Trials"
        '
        'AdxExcelParameterDescriptor17
        '
        Me.AdxExcelParameterDescriptor17.Description = "Enter a number between 0 and 1 for the event probability, which will be used to d" & _
    "efine the binomial distribution"
        Me.AdxExcelParameterDescriptor17.ParameterName = "Probability"
        '
        'AdxExcelFunctionDescriptor12
        '
        Me.AdxExcelFunctionDescriptor12.Description = "Generates random data from a hypergeometric distribution. The hypergeometric distr" & _
    "ibution is used for samples drawn from relatively small populations, without rep" & _
    "lacement."
        Me.AdxExcelFunctionDescriptor12.FunctionName = "HYPERGEOMETRICRAND"
        Me.AdxExcelFunctionDescriptor12.IsVolatile = True
        Me.AdxExcelFunctionDescriptor12.ParameterDescriptors.Add(Me.AdxExcelParameterDescriptor21)
        Me.AdxExcelFunctionDescriptor12.ParameterDescriptors.Add(Me.AdxExcelParameterDescriptor22)
        Me.AdxExcelFunctionDescriptor12.ParameterDescriptors.Add(Me.AdxExcelParameterDescriptor23)
        '
        'AdxExcelParameterDescriptor21
        '
        Me.AdxExcelParameterDescriptor21.Description = "Enter the population size, an integer number greater than zero."
        Me.AdxExcelParameterDescriptor21.ParameterName = "Population"
        '
        'AdxExcelParameterDescriptor22
        '
        Me.AdxExcelParameterDescriptor22.Description = "Enter the number of tagged individuals in the population, between 0 and the popula" & _
    "tion size."
        Me.AdxExcelParameterDescriptor22.ParameterName = "TaggedPopulation"
        '
        'AdxExcelParameterDescriptor23
        '
        Me.AdxExcelParameterDescriptor23.Description = "Enter the sample size, between 0 and the population size"
        Me.AdxExcelParameterDescriptor23.ParameterName = "Sample"
        '
        'AdxExcelFunctionDescriptor13
        '
        Me.AdxExcelFunctionDescriptor13.Description = "Generate random data from a Poisson distribution. The Poisson distribution is ofte" & _
    "n used when the probability of an event is small."
        Me.AdxExcelFunctionDescriptor13.FunctionName = "POISSONRAND"
        Me.AdxExcelFunctionDescriptor13.IsVolatile = True
        Me.AdxExcelFunctionDescriptor13.ParameterDescriptors.Add(Me.AdxExcelParameterDescriptor24)
        '
        'AdxExcelParameterDescriptor24
        '
        Me.AdxExcelParameterDescriptor24.Description = "Enter a mean value greater than 0, which will define the Poisson distribution"
        Me.AdxExcelParameterDescriptor24.ParameterName = "Mean"
        '
        'AdxExcelFunctionDescriptor14
        '
        Me.AdxExcelFunctionDescriptor14.Description = resources.GetString("AdxExcelFunctionDescriptor14.Description")
        Me.AdxExcelFunctionDescriptor14.FunctionName = "BETARAND"
        Me.AdxExcelFunctionDescriptor14.IsVolatile = True
        Me.AdxExcelFunctionDescriptor14.ParameterDescriptors.Add(Me.AdxExcelParameterDescriptor25)
        Me.AdxExcelFunctionDescriptor14.ParameterDescriptors.Add(Me.AdxExcelParameterDescriptor26)
        '
        'AdxExcelParameterDescriptor25
        '
        Me.AdxExcelParameterDescriptor25.Description = "Enter a number for the first shape parameter you want to define the beta distribut" & _
    "ion."
        Me.AdxExcelParameterDescriptor25.ParameterName = "Alpha"
        '
        'AdxExcelParameterDescriptor26
        '
        Me.AdxExcelParameterDescriptor26.Description = "Enter a number for the second shape parameter you want to define the beta distribu" & _
    "tion"
        Me.AdxExcelParameterDescriptor26.ParameterName = "Beta"
        '
        'AdxExcelFunctionDescriptor15
        '
        Me.AdxExcelFunctionDescriptor15.Description = "Generates random data from a Cauchy distribution. The Cauchy distribution is symme" & _
    "tric around zero, but the tails approach zero less quickly than do those of the " & _
    "normal distribution."
        Me.AdxExcelFunctionDescriptor15.FunctionName = "CAUCHYRAND"
        Me.AdxExcelFunctionDescriptor15.IsVolatile = True
        Me.AdxExcelFunctionDescriptor15.ParameterDescriptors.Add(Me.AdxExcelParameterDescriptor27)
        Me.AdxExcelFunctionDescriptor15.ParameterDescriptors.Add(Me.AdxExcelParameterDescriptor28)
        '
        'AdxExcelParameterDescriptor27
        '
        Me.AdxExcelParameterDescriptor27.Description = "Enter a number for the location you want to define the Cauchy distribution."
        Me.AdxExcelParameterDescriptor27.ParameterName = "Location"
        '
        'AdxExcelParameterDescriptor28
        '
        Me.AdxExcelParameterDescriptor28.Description = "Enter a number for the scale you want to define the Cauchy distribution"
        Me.AdxExcelParameterDescriptor28.ParameterName = "Scale"
        '
        'AdxExcelFunctionDescriptor16
        '
        Me.AdxExcelFunctionDescriptor16.Description = "Generates random data from a gamma distribution. The gamma distribution is often u" & _
    "sed to model positively skewed data. Use when random variables are greater than " & _
    "0."
        Me.AdxExcelFunctionDescriptor16.FunctionName = "GAMMARAND"
        Me.AdxExcelFunctionDescriptor16.IsVolatile = True
        Me.AdxExcelFunctionDescriptor16.ParameterDescriptors.Add(Me.AdxExcelParameterDescriptor29)
        Me.AdxExcelFunctionDescriptor16.ParameterDescriptors.Add(Me.AdxExcelParameterDescriptor30)
        Me.AdxExcelFunctionDescriptor16.ParameterDescriptors.Add(Me.AdxExcelParameterDescriptor31)
        '
        'AdxExcelParameterDescriptor29
        '
        Me.AdxExcelParameterDescriptor29.Description = "Enter a scale parameter to define the gamma distribution."
        Me.AdxExcelParameterDescriptor29.ParameterName = "Scale"
        '
        'AdxExcelParameterDescriptor30
        '
        Me.AdxExcelParameterDescriptor30.Description = "Enter a shape parameter to define the gamma distribution."
        Me.AdxExcelParameterDescriptor30.ParameterName = "Shape"
        '
        'AdxExcelParameterDescriptor31
        '
        Me.AdxExcelParameterDescriptor31.Description = "Enter a threshold parameter to define the gamma distribution"
        Me.AdxExcelParameterDescriptor31.ParameterName = "Threshold"
        '
        'AdxExcelFunctionDescriptor17
        '
        Me.AdxExcelFunctionDescriptor17.Description = resources.GetString("AdxExcelFunctionDescriptor17.Description")
        Me.AdxExcelFunctionDescriptor17.FunctionName = "TRIANGULARRAND"
        Me.AdxExcelFunctionDescriptor17.IsVolatile = True
        Me.AdxExcelFunctionDescriptor17.ParameterDescriptors.Add(Me.AdxExcelParameterDescriptor32)
        Me.AdxExcelFunctionDescriptor17.ParameterDescriptors.Add(Me.AdxExcelParameterDescriptor33)
        Me.AdxExcelFunctionDescriptor17.ParameterDescriptors.Add(Me.AdxExcelParameterDescriptor34)
        '
        'AdxExcelParameterDescriptor32
        '
        Me.AdxExcelParameterDescriptor32.Description = "Enter a number to define the minimum value for the triangular distribution."
        Me.AdxExcelParameterDescriptor32.ParameterName = "Min"
        '
        'AdxExcelParameterDescriptor33
        '
        Me.AdxExcelParameterDescriptor33.Description = "Enter a number to define the mode, the most likely observation, for the triangular" & _
    " distribution."
        Me.AdxExcelParameterDescriptor33.ParameterName = "Mode"
        '
        'AdxExcelParameterDescriptor34
        '
        Me.AdxExcelParameterDescriptor34.Description = "Enter a number to define the maximum value for the triangular distribution"
        Me.AdxExcelParameterDescriptor34.ParameterName = "Max"
        '
        'AdxExcelFunctionDescriptor19
        '
        Me.AdxExcelFunctionDescriptor19.Description = "Randomly samples cells from the specified range (with replacement)."
        Me.AdxExcelFunctionDescriptor19.FunctionName = "SAMPLEFROMRANGE"
        Me.AdxExcelFunctionDescriptor19.IsVolatile = True
        Me.AdxExcelFunctionDescriptor19.ParameterDescriptors.Add(Me.AdxExcelParameterDescriptor38)
        '
        'AdxExcelParameterDescriptor38
        '
        Me.AdxExcelParameterDescriptor38.Description = "Enter the range you want to sample from"
        Me.AdxExcelParameterDescriptor38.ParameterName = "Range"
        '
        'AdxExcelFunctionDescriptor10
        '
        Me.AdxExcelFunctionDescriptor10.Description = resources.GetString("AdxExcelFunctionDescriptor10.Description")
        Me.AdxExcelFunctionDescriptor10.FunctionName = "NEGATIVEBINOMIALRAND"
        Me.AdxExcelFunctionDescriptor10.IsVolatile = True
        Me.AdxExcelFunctionDescriptor10.ParameterDescriptors.Add(Me.AdxExcelParameterDescriptor18)
        Me.AdxExcelFunctionDescriptor10.ParameterDescriptors.Add(Me.AdxExcelParameterDescriptor19)
        '
        'AdxExcelParameterDescriptor18
        '
        Me.AdxExcelParameterDescriptor18.Description = "Enter a positive integer representing the number of times the event must occur."
        Me.AdxExcelParameterDescriptor18.ParameterName = "Events"
        '
        'AdxExcelParameterDescriptor19
        '
        Me.AdxExcelParameterDescriptor19.Description = "Enter a number between 0 and 1 for the probability that a specified event occurs"
        Me.AdxExcelParameterDescriptor19.ParameterName = "Probability"
        '
        'AdxExcelFunctionDescriptor11
        '
        Me.AdxExcelFunctionDescriptor11.Description = resources.GetString("AdxExcelFunctionDescriptor11.Description")
        Me.AdxExcelFunctionDescriptor11.FunctionName = "GEOMETRICRAND"
        Me.AdxExcelFunctionDescriptor11.IsVolatile = True
        Me.AdxExcelFunctionDescriptor11.ParameterDescriptors.Add(Me.AdxExcelParameterDescriptor20)
        '
        'AdxExcelParameterDescriptor20
        '
        Me.AdxExcelParameterDescriptor20.Description = "Enter a number between 0 and 1 for the probability that a specified event occurs"
        Me.AdxExcelParameterDescriptor20.ParameterName = "Probability"
        '
        'AdxExcelFunctionDescriptor18
        '
        Me.AdxExcelFunctionDescriptor18.Description = resources.GetString("AdxExcelFunctionDescriptor18.Description")
        Me.AdxExcelFunctionDescriptor18.FunctionName = "LOGNORMALRAND"
        Me.AdxExcelFunctionDescriptor18.IsVolatile = True
        Me.AdxExcelFunctionDescriptor18.ParameterDescriptors.Add(Me.AdxExcelParameterDescriptor35)
        Me.AdxExcelFunctionDescriptor18.ParameterDescriptors.Add(Me.AdxExcelParameterDescriptor36)
        Me.AdxExcelFunctionDescriptor18.ParameterDescriptors.Add(Me.AdxExcelParameterDescriptor37)
        '
        'AdxExcelParameterDescriptor35
        '
        Me.AdxExcelParameterDescriptor35.Description = "Enter a location to define the lognormal distribution."
        Me.AdxExcelParameterDescriptor35.ParameterName = "Location"
        '
        'AdxExcelParameterDescriptor36
        '
        Me.AdxExcelParameterDescriptor36.Description = "Enter a scale to define the lognormal distribution."
        Me.AdxExcelParameterDescriptor36.ParameterName = "Scale"
        '
        'AdxExcelParameterDescriptor37
        '
        Me.AdxExcelParameterDescriptor37.Description = "Enter a threshold to define the lognormal distribution"
        Me.AdxExcelParameterDescriptor37.ParameterName = "Threshold"
        '
        'AdxExcelFunctionDescriptor20
        '
        Me.AdxExcelFunctionDescriptor20.Description = "Generates random data from a Weibull distribution. The Weibull distribution is use" & _
    "ful to model product failures."
        Me.AdxExcelFunctionDescriptor20.FunctionName = "WEIBULLRAND"
        Me.AdxExcelFunctionDescriptor20.IsVolatile = True
        Me.AdxExcelFunctionDescriptor20.ParameterDescriptors.Add(Me.AdxExcelParameterDescriptor39)
        Me.AdxExcelFunctionDescriptor20.ParameterDescriptors.Add(Me.AdxExcelParameterDescriptor40)
        Me.AdxExcelFunctionDescriptor20.ParameterDescriptors.Add(Me.AdxExcelParameterDescriptor41)
        '
        'AdxExcelParameterDescriptor39
        '
        Me.AdxExcelParameterDescriptor39.Description = "Enter a shape parameter to define the Weibull distribution."
        Me.AdxExcelParameterDescriptor39.ParameterName = "Shape"
        '
        'AdxExcelParameterDescriptor40
        '
        Me.AdxExcelParameterDescriptor40.Description = "Enter a scale parameter to define the Weibull distribution."
        Me.AdxExcelParameterDescriptor40.ParameterName = "Scale"
        '
        'AdxExcelParameterDescriptor41
        '
        Me.AdxExcelParameterDescriptor41.Description = "Enter a threshold parameter to define the Weibull distribution"
        Me.AdxExcelParameterDescriptor41.ParameterName = "Threshold"
        '
        'AdxExcelFunctionDescriptor21
        '
        Me.AdxExcelFunctionDescriptor21.Description = "Generates random data from an F distribution. Use when random variables are greater" & _
    " than 0."
        Me.AdxExcelFunctionDescriptor21.FunctionName = "FRAND"
        Me.AdxExcelFunctionDescriptor21.IsVolatile = True
        Me.AdxExcelFunctionDescriptor21.ParameterDescriptors.Add(Me.AdxExcelParameterDescriptor43)
        Me.AdxExcelFunctionDescriptor21.ParameterDescriptors.Add(Me.AdxExcelParameterDescriptor44)
        '
        'AdxExcelParameterDescriptor43
        '
        Me.AdxExcelParameterDescriptor43.Description = "Enter the number of degrees of freedom for the numerator."
        Me.AdxExcelParameterDescriptor43.ParameterName = "NumDF"
        '
        'AdxExcelParameterDescriptor44
        '
        Me.AdxExcelParameterDescriptor44.Description = "Enter the number of degrees of freedom for the denominator"
        Me.AdxExcelParameterDescriptor44.ParameterName = "DenDF"
        '
        'AdxExcelFunctionDescriptor22
        '
        Me.AdxExcelFunctionDescriptor22.Description = "Generates random data from a t distribution."
        Me.AdxExcelFunctionDescriptor22.FunctionName = "STUDENTTRAND"
        Me.AdxExcelFunctionDescriptor22.IsVolatile = True
        Me.AdxExcelFunctionDescriptor22.ParameterDescriptors.Add(Me.AdxExcelParameterDescriptor42)
        '
        'AdxExcelParameterDescriptor42
        '
        Me.AdxExcelParameterDescriptor42.Description = "Enter the number of degrees of freedom which will be used to define the t distribu" & _
    "tion"
        Me.AdxExcelParameterDescriptor42.ParameterName = "DF"
        '
        'AdxExcelFunctionDescriptor23
        '
        Me.AdxExcelFunctionDescriptor23.Description = "Generates random data from a Laplace distribution (also called the double exponent" & _
    "ial distribution). The Laplace distribution is used when the distribution is mor" & _
    "e peaked than a normal distribution."
        Me.AdxExcelFunctionDescriptor23.FunctionName = "LAPLACERAND"
        Me.AdxExcelFunctionDescriptor23.IsVolatile = True
        Me.AdxExcelFunctionDescriptor23.ParameterDescriptors.Add(Me.AdxExcelParameterDescriptor45)
        Me.AdxExcelFunctionDescriptor23.ParameterDescriptors.Add(Me.AdxExcelParameterDescriptor46)
        '
        'AdxExcelParameterDescriptor45
        '
        Me.AdxExcelParameterDescriptor45.Description = "Enter a number for the location which will be used to define the Laplace distribut" & _
    "ion."
        Me.AdxExcelParameterDescriptor45.ParameterName = "Location"
        '
        'AdxExcelParameterDescriptor46
        '
        Me.AdxExcelParameterDescriptor46.Description = "Enter a number for the scale which will be used to define the Laplace distribution"
        Me.AdxExcelParameterDescriptor46.ParameterName = "Scale"
        '
        'AdxExcelFunctionDescriptor24
        '
        Me.AdxExcelFunctionDescriptor24.Description = resources.GetString("AdxExcelFunctionDescriptor24.Description")
        Me.AdxExcelFunctionDescriptor24.FunctionName = "ERLANGRAND"
        Me.AdxExcelFunctionDescriptor24.IsVolatile = True
        Me.AdxExcelFunctionDescriptor24.ParameterDescriptors.Add(Me.AdxExcelParameterDescriptor47)
        Me.AdxExcelFunctionDescriptor24.ParameterDescriptors.Add(Me.AdxExcelParameterDescriptor48)
        '
        'AdxExcelParameterDescriptor47
        '
        Me.AdxExcelParameterDescriptor47.Description = "Enter an integer for the order which will be used to define the Erlang distributio" & _
    "n."
        Me.AdxExcelParameterDescriptor47.ParameterName = "Order"
        '
        'AdxExcelParameterDescriptor48
        '
        Me.AdxExcelParameterDescriptor48.Description = "Enter a number for the scale which will be used to define the Erlang distribution"
        Me.AdxExcelParameterDescriptor48.ParameterName = "Scale"
        '
        'AdxExcelFunctionDescriptor25
        '
        Me.AdxExcelFunctionDescriptor25.Description = "Generates random data from a generalized Pareto distribution."
        Me.AdxExcelFunctionDescriptor25.FunctionName = "GENERALIZEDPARETORAND"
        Me.AdxExcelFunctionDescriptor25.IsVolatile = True
        Me.AdxExcelFunctionDescriptor25.ParameterDescriptors.Add(Me.AdxExcelParameterDescriptor49)
        Me.AdxExcelFunctionDescriptor25.ParameterDescriptors.Add(Me.AdxExcelParameterDescriptor50)
        Me.AdxExcelFunctionDescriptor25.ParameterDescriptors.Add(Me.AdxExcelParameterDescriptor51)
        '
        'AdxExcelParameterDescriptor49
        '
        Me.AdxExcelParameterDescriptor49.Description = "Enter a number for the shape which will be used to define the generalized Pareto " & _
    "distribution."
        Me.AdxExcelParameterDescriptor49.ParameterName = "Shape"
        '
        'AdxExcelParameterDescriptor50
        '
        Me.AdxExcelParameterDescriptor50.Description = "Enter a number for the scale which will be used to define the generalized Pareto " & _
    "distribution."
        Me.AdxExcelParameterDescriptor50.ParameterName = "Scale"
        '
        'AdxExcelParameterDescriptor51
        '
        Me.AdxExcelParameterDescriptor51.Description = "Enter a number for the location which will be used to define the generalized Paret" & _
    "o distribution"
        Me.AdxExcelParameterDescriptor51.ParameterName = "Location"
        '
        'AdxExcelFunctionDescriptor26
        '
        Me.AdxExcelFunctionDescriptor26.Description = "Generates random data from a Gumbel distribution. The Gumbel distribution is a ske" & _
    "wed, heavy-tailed distribution that is sometimes used to model the distribution " & _
    "of incomes."
        Me.AdxExcelFunctionDescriptor26.FunctionName = "GUMBELRAND"
        Me.AdxExcelFunctionDescriptor26.IsVolatile = True
        Me.AdxExcelFunctionDescriptor26.ParameterDescriptors.Add(Me.AdxExcelParameterDescriptor52)
        Me.AdxExcelFunctionDescriptor26.ParameterDescriptors.Add(Me.AdxExcelParameterDescriptor53)
        '
        'AdxExcelParameterDescriptor52
        '
        Me.AdxExcelParameterDescriptor52.Description = "Enter a number for the scale which will be used to define the Gumbel distribution." & _
    ""
        Me.AdxExcelParameterDescriptor52.ParameterName = "Scale"
        '
        'AdxExcelParameterDescriptor53
        '
        Me.AdxExcelParameterDescriptor53.Description = "Enter a number for the location which will be used to define the Gumbel distributi" & _
    "on"
        Me.AdxExcelParameterDescriptor53.ParameterName = "Location"
        '
        'AdxExcelFunctionDescriptor27
        '
        Me.AdxExcelFunctionDescriptor27.Description = "Generates random data from an inverse Gaussian distribution. The inverse Gaussian " & _
    "distribution is used in the study of diffusion processes. It can also be used fo" & _
    "r a lifetime distribution model."
        Me.AdxExcelFunctionDescriptor27.FunctionName = "INVERSEGAUSSIANRAND"
        Me.AdxExcelFunctionDescriptor27.IsVolatile = True
        Me.AdxExcelFunctionDescriptor27.ParameterDescriptors.Add(Me.AdxExcelParameterDescriptor54)
        Me.AdxExcelFunctionDescriptor27.ParameterDescriptors.Add(Me.AdxExcelParameterDescriptor55)
        '
        'AdxExcelParameterDescriptor54
        '
        Me.AdxExcelParameterDescriptor54.Description = "Enter a number for the scale which will be used to define the inverse Gaussian dis" & _
    "tribution."
        Me.AdxExcelParameterDescriptor54.ParameterName = "Scale"
        '
        'AdxExcelParameterDescriptor55
        '
        Me.AdxExcelParameterDescriptor55.Description = "Enter a number for the location which will be used to define the inverse Gaussian " & _
    "distribution"
        Me.AdxExcelParameterDescriptor55.ParameterName = "Location"
        '
        'AdxExcelFunctionDescriptor28
        '
        Me.AdxExcelFunctionDescriptor28.Description = "Generates random data from a Maxwell distribution. The Maxwell distribution is the" & _
    " distribution of speeds of molecules in thermal equilibrium."
        Me.AdxExcelFunctionDescriptor28.FunctionName = "MAXWELLRAND"
        Me.AdxExcelFunctionDescriptor28.IsVolatile = True
        Me.AdxExcelFunctionDescriptor28.ParameterDescriptors.Add(Me.AdxExcelParameterDescriptor56)
        '
        'AdxExcelParameterDescriptor56
        '
        Me.AdxExcelParameterDescriptor56.Description = "Enter a number for the scale which will be used to define the Maxwell distribution" & _
    ""
        Me.AdxExcelParameterDescriptor56.ParameterName = "Scale"
        '
        'AdxExcelFunctionDescriptor29
        '
        Me.AdxExcelFunctionDescriptor29.Description = "Generates random data from a Raleigh distribution. The Rayleigh distribution is mo" & _
    "st commonly used for modeling the reliability and lifetime of equipment."
        Me.AdxExcelFunctionDescriptor29.FunctionName = "RALEIGHRAND"
        Me.AdxExcelFunctionDescriptor29.IsVolatile = True
        Me.AdxExcelFunctionDescriptor29.ParameterDescriptors.Add(Me.AdxExcelParameterDescriptor57)
        '
        'AdxExcelParameterDescriptor57
        '
        Me.AdxExcelParameterDescriptor57.Description = "Enter a number for the scale which will be used to define the Raleigh distribution" & _
    ""
        Me.AdxExcelParameterDescriptor57.ParameterName = "Scale"
        '
        'AdxExcelFunctionDescriptor30
        '
        Me.AdxExcelFunctionDescriptor30.Description = "Executes the specified macro each time the workbook is re-calculated."
        Me.AdxExcelFunctionDescriptor30.FunctionName = "RUNMACRO"
        Me.AdxExcelFunctionDescriptor30.IsVolatile = True
        Me.AdxExcelFunctionDescriptor30.ParameterDescriptors.Add(Me.AdxExcelParameterDescriptor58)
        '
        'AdxExcelParameterDescriptor58
        '
        Me.AdxExcelParameterDescriptor58.Description = "Specify the name of the macro, e.g. ""Macro1"""
        Me.AdxExcelParameterDescriptor58.ParameterName = "Name"
        '
        'AdxExcelFunctionDescriptor31
        '
        Me.AdxExcelFunctionDescriptor31.Description = resources.GetString("AdxExcelFunctionDescriptor31.Description")
        Me.AdxExcelFunctionDescriptor31.FunctionName = "DISCRETETRIANGULARRAND"
        Me.AdxExcelFunctionDescriptor31.IsVolatile = True
        Me.AdxExcelFunctionDescriptor31.ParameterDescriptors.Add(Me.AdxExcelParameterDescriptor59)
        Me.AdxExcelFunctionDescriptor31.ParameterDescriptors.Add(Me.AdxExcelParameterDescriptor60)
        Me.AdxExcelFunctionDescriptor31.ParameterDescriptors.Add(Me.AdxExcelParameterDescriptor61)
        '
        'AdxExcelParameterDescriptor59
        '
        Me.AdxExcelParameterDescriptor59.Description = "Enter a number to define the minimum value for the discrete triangular distributio" & _
    "n."
        Me.AdxExcelParameterDescriptor59.ParameterName = "Min"
        '
        'AdxExcelParameterDescriptor60
        '
        Me.AdxExcelParameterDescriptor60.Description = "Enter a number to define the mode for the discrete triangular distribution."
        Me.AdxExcelParameterDescriptor60.ParameterName = "Mode"
        '
        'AdxExcelParameterDescriptor61
        '
        Me.AdxExcelParameterDescriptor61.Description = "Enter a number to define the maximum value for the discrete triangular distribution" & _
    ""
        Me.AdxExcelParameterDescriptor61.ParameterName = "Max"
        '
        'AdxExcelFunctionDescriptor32
        '
        Me.AdxExcelFunctionDescriptor32.Description = "Generates random data from a user-defined discrete distribution."
        Me.AdxExcelFunctionDescriptor32.FunctionName = "USERDEFINEDRAND"
        Me.AdxExcelFunctionDescriptor32.IsVolatile = True
        Me.AdxExcelFunctionDescriptor32.ParameterDescriptors.Add(Me.AdxExcelParameterDescriptor62)
        '
        'AdxExcelParameterDescriptor62
        '
        Me.AdxExcelParameterDescriptor62.Description = "Enter a range with values in the first column and relative frequencies (or probabi" & _
    "lities) in the second column"
        Me.AdxExcelParameterDescriptor62.ParameterName = "Range"
        '
        'AdxExcelFunctionDescriptor33
        '
        Me.AdxExcelFunctionDescriptor33.Description = "The PERT distribution is used for modeling expert estimates, where one is given th" & _
    "e expert's minimum, most likely and maximum guesses. It is a direct alternative " & _
    "to a Triangular distribution."
        Me.AdxExcelFunctionDescriptor33.FunctionName = "PERTRAND"
        Me.AdxExcelFunctionDescriptor33.IsVolatile = True
        Me.AdxExcelFunctionDescriptor33.ParameterDescriptors.Add(Me.AdxExcelParameterDescriptor63)
        Me.AdxExcelFunctionDescriptor33.ParameterDescriptors.Add(Me.AdxExcelParameterDescriptor64)
        Me.AdxExcelFunctionDescriptor33.ParameterDescriptors.Add(Me.AdxExcelParameterDescriptor65)
        '
        'AdxExcelParameterDescriptor63
        '
        Me.AdxExcelParameterDescriptor63.Description = "Enter a number to define the minimum value for the PERT distribution."
        Me.AdxExcelParameterDescriptor63.ParameterName = "Min"
        '
        'AdxExcelParameterDescriptor64
        '
        Me.AdxExcelParameterDescriptor64.Description = "Enter a number to define the most likely value for the PERT distribution."
        Me.AdxExcelParameterDescriptor64.ParameterName = "Mode"
        '
        'AdxExcelParameterDescriptor65
        '
        Me.AdxExcelParameterDescriptor65.Description = "Enter a number to define the maximum value for the PERT distribution"
        Me.AdxExcelParameterDescriptor65.ParameterName = "Max"
        '
        'XLLRandomNumbers
        '
        Me.AddinName = "Six Sigma Toolbox"

    End Sub


End Class
