Partial Class AddinModule
    Inherits AddinExpress.MSO.ADXAddinModule

    'NOTE: The following procedure is required by the component designer
    'It can be modified using the component designer.  
    'Do not modify it using the code editor.
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(AddinModule))
        Me.AdxRibbonTabDALTATO = New AddinExpress.MSO.ADXRibbonTab(Me.components)
        Me.MCGroup = New AddinExpress.MSO.ADXRibbonGroup(Me.components)
        Me.MCIdentify = New AddinExpress.MSO.ADXRibbonButton(Me.components)
        Me.ImageList64 = New System.Windows.Forms.ImageList(Me.components)
        Me.AdxRibbonMenu2 = New AddinExpress.MSO.ADXRibbonMenu(Me.components)
        Me.AdxRibbonMenuSeparator5 = New AddinExpress.MSO.ADXRibbonMenuSeparator(Me.components)
        Me.MCNormal = New AddinExpress.MSO.ADXRibbonButton(Me.components)
        Me.ImageList32 = New System.Windows.Forms.ImageList(Me.components)
        Me.MCUniform = New AddinExpress.MSO.ADXRibbonButton(Me.components)
        Me.AdxRibbonMenuSeparator1 = New AddinExpress.MSO.ADXRibbonMenuSeparator(Me.components)
        Me.MCDiscreteUniform = New AddinExpress.MSO.ADXRibbonButton(Me.components)
        Me.MCDiscreteTriangular = New AddinExpress.MSO.ADXRibbonButton(Me.components)
        Me.MCBernoulli = New AddinExpress.MSO.ADXRibbonButton(Me.components)
        Me.MCBinomial = New AddinExpress.MSO.ADXRibbonButton(Me.components)
        Me.MCGeometric = New AddinExpress.MSO.ADXRibbonButton(Me.components)
        Me.MCNegativeBinomial = New AddinExpress.MSO.ADXRibbonButton(Me.components)
        Me.MCHypergeometric = New AddinExpress.MSO.ADXRibbonButton(Me.components)
        Me.MCPoisson = New AddinExpress.MSO.ADXRibbonButton(Me.components)
        Me.MCUserDefined = New AddinExpress.MSO.ADXRibbonButton(Me.components)
        Me.AdxRibbonMenuSeparator2 = New AddinExpress.MSO.ADXRibbonMenuSeparator(Me.components)
        Me.MCBeta = New AddinExpress.MSO.ADXRibbonButton(Me.components)
        Me.MCCauchy = New AddinExpress.MSO.ADXRibbonButton(Me.components)
        Me.MCErlang = New AddinExpress.MSO.ADXRibbonButton(Me.components)
        Me.MCExponential = New AddinExpress.MSO.ADXRibbonButton(Me.components)
        Me.MCGamma = New AddinExpress.MSO.ADXRibbonButton(Me.components)
        Me.MCGeneralPareto = New AddinExpress.MSO.ADXRibbonButton(Me.components)
        Me.MCGumbel = New AddinExpress.MSO.ADXRibbonButton(Me.components)
        Me.MCInverseGaussian = New AddinExpress.MSO.ADXRibbonButton(Me.components)
        Me.MCLaplace = New AddinExpress.MSO.ADXRibbonButton(Me.components)
        Me.MCLogistic = New AddinExpress.MSO.ADXRibbonButton(Me.components)
        Me.MCLoglogistic = New AddinExpress.MSO.ADXRibbonButton(Me.components)
        Me.MCLognormal = New AddinExpress.MSO.ADXRibbonButton(Me.components)
        Me.MCMaxwell = New AddinExpress.MSO.ADXRibbonButton(Me.components)
        Me.MCPertDistribution = New AddinExpress.MSO.ADXRibbonButton(Me.components)
        Me.MCRaleigh = New AddinExpress.MSO.ADXRibbonButton(Me.components)
        Me.MCTriangular = New AddinExpress.MSO.ADXRibbonButton(Me.components)
        Me.MCWeibull = New AddinExpress.MSO.ADXRibbonButton(Me.components)
        Me.AdxRibbonMenuSeparator4 = New AddinExpress.MSO.ADXRibbonMenuSeparator(Me.components)
        Me.MCChisquare = New AddinExpress.MSO.ADXRibbonButton(Me.components)
        Me.MCFdistribution = New AddinExpress.MSO.ADXRibbonButton(Me.components)
        Me.MCStudentT = New AddinExpress.MSO.ADXRibbonButton(Me.components)
        Me.AdxRibbonMenuSeparator3 = New AddinExpress.MSO.ADXRibbonMenuSeparator(Me.components)
        Me.MCSampleFromRange = New AddinExpress.MSO.ADXRibbonButton(Me.components)
        Me.MCRunMacro = New AddinExpress.MSO.ADXRibbonButton(Me.components)
        Me.MCAddOutput = New AddinExpress.MSO.ADXRibbonButton(Me.components)
        Me.AdxRibbonSeparator1 = New AddinExpress.MSO.ADXRibbonSeparator(Me.components)
        Me.MCIterations = New AddinExpress.MSO.ADXRibbonComboBox(Me.components)
        Me.AdxRibbonItem1 = New AddinExpress.MSO.ADXRibbonItem(Me.components)
        Me.AdxRibbonItem2 = New AddinExpress.MSO.ADXRibbonItem(Me.components)
        Me.AdxRibbonItem3 = New AddinExpress.MSO.ADXRibbonItem(Me.components)
        Me.MCClearOutputList = New AddinExpress.MSO.ADXRibbonButton(Me.components)
        Me.MCOptions = New AddinExpress.MSO.ADXRibbonButton(Me.components)
        Me.AdxRibbonSeparator2 = New AddinExpress.MSO.ADXRibbonSeparator(Me.components)
        Me.MCSimulate = New AddinExpress.MSO.ADXRibbonButton(Me.components)
        Me.AdxRibbonGroup1 = New AddinExpress.MSO.ADXRibbonGroup(Me.components)
        Me.AdxRibbonMenu1 = New AddinExpress.MSO.ADXRibbonMenu(Me.components)
        Me.MCAbout = New AddinExpress.MSO.ADXRibbonButton(Me.components)
        Me.MCUpdateOnline = New AddinExpress.MSO.ADXRibbonButton(Me.components)
        Me.MCSendFeedback = New AddinExpress.MSO.ADXRibbonButton(Me.components)
        Me.AdxCommandBar1 = New AddinExpress.MSO.ADXCommandBar(Me.components)
        Me.AdxCommandBarIdentify = New AddinExpress.MSO.ADXCommandBarButton(Me.components)
        Me.AdxCommandBarDefineInput = New AddinExpress.MSO.ADXCommandBarButton(Me.components)
        Me.AdxCommandBarAddoutput = New AddinExpress.MSO.ADXCommandBarButton(Me.components)
        Me.AdxCommandBarIterations = New AddinExpress.MSO.ADXCommandBarComboBox(Me.components)
        Me.AdxCommandBarClearAll = New AddinExpress.MSO.ADXCommandBarButton(Me.components)
        Me.AdxCommandBarOptions = New AddinExpress.MSO.ADXCommandBarButton(Me.components)
        Me.AdxCommandBarRunSim = New AddinExpress.MSO.ADXCommandBarButton(Me.components)
        Me.AdxCommandBarAbout = New AddinExpress.MSO.ADXCommandBarButton(Me.components)
        Me.AdxCommandBarGiveFeedback = New AddinExpress.MSO.ADXCommandBarButton(Me.components)
        Me.adxExcelEvents = New AddinExpress.MSO.ADXExcelAppEvents(Me.components)
        '
        'AdxRibbonTabDALTATO
        '
        Me.AdxRibbonTabDALTATO.Caption = "Six Sigma tools"
        Me.AdxRibbonTabDALTATO.Controls.Add(Me.MCGroup)
        Me.AdxRibbonTabDALTATO.Controls.Add(Me.AdxRibbonGroup1)
        Me.AdxRibbonTabDALTATO.Id = "adxRibbonTab_84603c0c213c4e489129680593e383a6"
        Me.AdxRibbonTabDALTATO.Ribbons = CType(524288, AddinExpress.MSO.ADXRibbons)
        '
        'MCGroup
        '
        Me.MCGroup.Caption = "Monte Carlo simulation"
        Me.MCGroup.Controls.Add(Me.MCIdentify)
        Me.MCGroup.Controls.Add(Me.AdxRibbonMenu2)
        Me.MCGroup.Controls.Add(Me.MCAddOutput)
        Me.MCGroup.Controls.Add(Me.AdxRibbonSeparator1)
        Me.MCGroup.Controls.Add(Me.MCIterations)
        Me.MCGroup.Controls.Add(Me.MCClearOutputList)
        Me.MCGroup.Controls.Add(Me.MCOptions)
        Me.MCGroup.Controls.Add(Me.AdxRibbonSeparator2)
        Me.MCGroup.Controls.Add(Me.MCSimulate)
        Me.MCGroup.Id = "adxRibbonGroup_8e4c7f90142f4107b636914cdb63931c"
        Me.MCGroup.ImageTransparentColor = System.Drawing.Color.Transparent
        Me.MCGroup.Ribbons = CType(524288, AddinExpress.MSO.ADXRibbons)
        '
        'MCIdentify
        '
        Me.MCIdentify.Caption = "Identify distribution"
        Me.MCIdentify.Id = "adxRibbonButton_9d98af61e14947f3a63cc26594fe31aa"
        Me.MCIdentify.Image = 8
        Me.MCIdentify.ImageList = Me.ImageList64
        Me.MCIdentify.ImageTransparentColor = System.Drawing.Color.Transparent
        Me.MCIdentify.Ribbons = CType(524288, AddinExpress.MSO.ADXRibbons)
        Me.MCIdentify.Size = AddinExpress.MSO.ADXRibbonXControlSize.adxRibbonXControlSizeLarge
        '
        'ImageList64
        '
        Me.ImageList64.ImageStream = CType(resources.GetObject("ImageList64.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me.ImageList64.TransparentColor = System.Drawing.Color.Transparent
        Me.ImageList64.Images.SetKeyName(0, "About64.png")
        Me.ImageList64.Images.SetKeyName(1, "Clear64.png")
        Me.ImageList64.Images.SetKeyName(2, "Email64.png")
        Me.ImageList64.Images.SetKeyName(3, "Function64.png")
        Me.ImageList64.Images.SetKeyName(4, "Help64.png")
        Me.ImageList64.Images.SetKeyName(5, "RunSim64.png")
        Me.ImageList64.Images.SetKeyName(6, "Settings64.png")
        Me.ImageList64.Images.SetKeyName(7, "AddOutput64.png")
        Me.ImageList64.Images.SetKeyName(8, "Identify64.png")
        Me.ImageList64.Images.SetKeyName(9, "Update64.png")
        '
        'AdxRibbonMenu2
        '
        Me.AdxRibbonMenu2.Caption = "Random input"
        Me.AdxRibbonMenu2.Controls.Add(Me.AdxRibbonMenuSeparator5)
        Me.AdxRibbonMenu2.Controls.Add(Me.MCNormal)
        Me.AdxRibbonMenu2.Controls.Add(Me.MCUniform)
        Me.AdxRibbonMenu2.Controls.Add(Me.AdxRibbonMenuSeparator1)
        Me.AdxRibbonMenu2.Controls.Add(Me.MCDiscreteUniform)
        Me.AdxRibbonMenu2.Controls.Add(Me.MCDiscreteTriangular)
        Me.AdxRibbonMenu2.Controls.Add(Me.MCBernoulli)
        Me.AdxRibbonMenu2.Controls.Add(Me.MCBinomial)
        Me.AdxRibbonMenu2.Controls.Add(Me.MCGeometric)
        Me.AdxRibbonMenu2.Controls.Add(Me.MCNegativeBinomial)
        Me.AdxRibbonMenu2.Controls.Add(Me.MCHypergeometric)
        Me.AdxRibbonMenu2.Controls.Add(Me.MCPoisson)
        Me.AdxRibbonMenu2.Controls.Add(Me.MCUserDefined)
        Me.AdxRibbonMenu2.Controls.Add(Me.AdxRibbonMenuSeparator2)
        Me.AdxRibbonMenu2.Controls.Add(Me.MCBeta)
        Me.AdxRibbonMenu2.Controls.Add(Me.MCCauchy)
        Me.AdxRibbonMenu2.Controls.Add(Me.MCErlang)
        Me.AdxRibbonMenu2.Controls.Add(Me.MCExponential)
        Me.AdxRibbonMenu2.Controls.Add(Me.MCGamma)
        Me.AdxRibbonMenu2.Controls.Add(Me.MCGeneralPareto)
        Me.AdxRibbonMenu2.Controls.Add(Me.MCGumbel)
        Me.AdxRibbonMenu2.Controls.Add(Me.MCInverseGaussian)
        Me.AdxRibbonMenu2.Controls.Add(Me.MCLaplace)
        Me.AdxRibbonMenu2.Controls.Add(Me.MCLogistic)
        Me.AdxRibbonMenu2.Controls.Add(Me.MCLoglogistic)
        Me.AdxRibbonMenu2.Controls.Add(Me.MCLognormal)
        Me.AdxRibbonMenu2.Controls.Add(Me.MCMaxwell)
        Me.AdxRibbonMenu2.Controls.Add(Me.MCPertDistribution)
        Me.AdxRibbonMenu2.Controls.Add(Me.MCRaleigh)
        Me.AdxRibbonMenu2.Controls.Add(Me.MCTriangular)
        Me.AdxRibbonMenu2.Controls.Add(Me.MCWeibull)
        Me.AdxRibbonMenu2.Controls.Add(Me.AdxRibbonMenuSeparator4)
        Me.AdxRibbonMenu2.Controls.Add(Me.MCChisquare)
        Me.AdxRibbonMenu2.Controls.Add(Me.MCFdistribution)
        Me.AdxRibbonMenu2.Controls.Add(Me.MCStudentT)
        Me.AdxRibbonMenu2.Controls.Add(Me.AdxRibbonMenuSeparator3)
        Me.AdxRibbonMenu2.Controls.Add(Me.MCSampleFromRange)
        Me.AdxRibbonMenu2.Controls.Add(Me.MCRunMacro)
        Me.AdxRibbonMenu2.Id = "adxRibbonMenu_1ee50bcc04a7406f849bc07e9e80cfc0"
        Me.AdxRibbonMenu2.Image = 3
        Me.AdxRibbonMenu2.ImageList = Me.ImageList64
        Me.AdxRibbonMenu2.ImageTransparentColor = System.Drawing.Color.Transparent
        Me.AdxRibbonMenu2.Ribbons = CType(524288, AddinExpress.MSO.ADXRibbons)
        Me.AdxRibbonMenu2.Size = AddinExpress.MSO.ADXRibbonXControlSize.adxRibbonXControlSizeLarge
        '
        'AdxRibbonMenuSeparator5
        '
        Me.AdxRibbonMenuSeparator5.Caption = "Common distributions"
        Me.AdxRibbonMenuSeparator5.Id = "adxRibbonMenuSeparator_d44539b936874fc18dbdd83345f42460"
        Me.AdxRibbonMenuSeparator5.Ribbons = CType(524288, AddinExpress.MSO.ADXRibbons)
        '
        'MCNormal
        '
        Me.MCNormal.Caption = "Normal distribution"
        Me.MCNormal.Id = "adxRibbonButton_8c1aa6db46fb461e8bd4d9bdf5f8ecb6"
        Me.MCNormal.Image = 10
        Me.MCNormal.ImageList = Me.ImageList32
        Me.MCNormal.ImageTransparentColor = System.Drawing.Color.Transparent
        Me.MCNormal.Ribbons = CType(524288, AddinExpress.MSO.ADXRibbons)
        '
        'ImageList32
        '
        Me.ImageList32.ImageStream = CType(resources.GetObject("ImageList32.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me.ImageList32.TransparentColor = System.Drawing.Color.Transparent
        Me.ImageList32.Images.SetKeyName(0, "About32.png")
        Me.ImageList32.Images.SetKeyName(1, "Clear32.png")
        Me.ImageList32.Images.SetKeyName(2, "Email32.png")
        Me.ImageList32.Images.SetKeyName(3, "Function32.png")
        Me.ImageList32.Images.SetKeyName(4, "Help32.png")
        Me.ImageList32.Images.SetKeyName(5, "RunSim32.png")
        Me.ImageList32.Images.SetKeyName(6, "Settings32.png")
        Me.ImageList32.Images.SetKeyName(7, "AddOutput32.png")
        Me.ImageList32.Images.SetKeyName(8, "Identify32.png")
        Me.ImageList32.Images.SetKeyName(9, "Update32.png")
        Me.ImageList32.Images.SetKeyName(10, "Normal32.png")
        Me.ImageList32.Images.SetKeyName(11, "Continuous32.png")
        Me.ImageList32.Images.SetKeyName(12, "Exponential32.png")
        Me.ImageList32.Images.SetKeyName(13, "Uniform32.png")
        Me.ImageList32.Images.SetKeyName(14, "Triangel32.png")
        Me.ImageList32.Images.SetKeyName(15, "DiscreteUniform32.png")
        Me.ImageList32.Images.SetKeyName(16, "Discrete32.png")
        Me.ImageList32.Images.SetKeyName(17, "Bernoulli32.png")
        Me.ImageList32.Images.SetKeyName(18, "Range32.png")
        Me.ImageList32.Images.SetKeyName(19, "UserDefined32.png")
        Me.ImageList32.Images.SetKeyName(20, "RunMacro32.png")
        '
        'MCUniform
        '
        Me.MCUniform.Caption = "Uniform distribution"
        Me.MCUniform.Id = "adxRibbonButton_546593950f8c454fb8dc6dea354449c2"
        Me.MCUniform.Image = 13
        Me.MCUniform.ImageList = Me.ImageList32
        Me.MCUniform.ImageTransparentColor = System.Drawing.Color.Transparent
        Me.MCUniform.Ribbons = CType(524288, AddinExpress.MSO.ADXRibbons)
        '
        'AdxRibbonMenuSeparator1
        '
        Me.AdxRibbonMenuSeparator1.Caption = "Discrete distributions"
        Me.AdxRibbonMenuSeparator1.Id = "adxRibbonMenuSeparator_22bfb970461e43d8b0a1bc0717250f7d"
        Me.AdxRibbonMenuSeparator1.Ribbons = CType(524288, AddinExpress.MSO.ADXRibbons)
        '
        'MCDiscreteUniform
        '
        Me.MCDiscreteUniform.Caption = "Discrete uniform distribution"
        Me.MCDiscreteUniform.Id = "adxRibbonButton_f55a75561a364e5aa783823367a10205"
        Me.MCDiscreteUniform.Image = 15
        Me.MCDiscreteUniform.ImageList = Me.ImageList32
        Me.MCDiscreteUniform.ImageTransparentColor = System.Drawing.Color.Transparent
        Me.MCDiscreteUniform.Ribbons = CType(524288, AddinExpress.MSO.ADXRibbons)
        '
        'MCDiscreteTriangular
        '
        Me.MCDiscreteTriangular.Caption = "Discrete triangular distribution"
        Me.MCDiscreteTriangular.Id = "adxRibbonButton_6352d05b74134bd6a8ffaa0ed28134ab"
        Me.MCDiscreteTriangular.Image = 16
        Me.MCDiscreteTriangular.ImageList = Me.ImageList32
        Me.MCDiscreteTriangular.ImageTransparentColor = System.Drawing.Color.Transparent
        Me.MCDiscreteTriangular.Ribbons = CType(524288, AddinExpress.MSO.ADXRibbons)
        '
        'MCBernoulli
        '
        Me.MCBernoulli.Caption = "Bernoulli distribution"
        Me.MCBernoulli.Id = "adxRibbonButton_3a5455dc756f463b8dc0996b5040b549"
        Me.MCBernoulli.Image = 17
        Me.MCBernoulli.ImageList = Me.ImageList32
        Me.MCBernoulli.ImageTransparentColor = System.Drawing.Color.Transparent
        Me.MCBernoulli.Ribbons = CType(524288, AddinExpress.MSO.ADXRibbons)
        '
        'MCBinomial
        '
        Me.MCBinomial.Caption = "Binomial distribution"
        Me.MCBinomial.Id = "adxRibbonButton_2877ed3d5fd94c8fb71c27ab462aed84"
        Me.MCBinomial.Image = 16
        Me.MCBinomial.ImageList = Me.ImageList32
        Me.MCBinomial.ImageTransparentColor = System.Drawing.Color.Transparent
        Me.MCBinomial.Ribbons = CType(524288, AddinExpress.MSO.ADXRibbons)
        '
        'MCGeometric
        '
        Me.MCGeometric.Caption = "Geometric distribution"
        Me.MCGeometric.Id = "adxRibbonButton_978af9c6d5e54217ace934c88871347e"
        Me.MCGeometric.Image = 16
        Me.MCGeometric.ImageList = Me.ImageList32
        Me.MCGeometric.ImageTransparentColor = System.Drawing.Color.Transparent
        Me.MCGeometric.Ribbons = CType(524288, AddinExpress.MSO.ADXRibbons)
        '
        'MCNegativeBinomial
        '
        Me.MCNegativeBinomial.Caption = "Negative binomial"
        Me.MCNegativeBinomial.Id = "adxRibbonButton_72d40c25d9dd4c5f86bf1541aecbd6e6"
        Me.MCNegativeBinomial.Image = 16
        Me.MCNegativeBinomial.ImageList = Me.ImageList32
        Me.MCNegativeBinomial.ImageTransparentColor = System.Drawing.Color.Transparent
        Me.MCNegativeBinomial.Ribbons = CType(524288, AddinExpress.MSO.ADXRibbons)
        '
        'MCHypergeometric
        '
        Me.MCHypergeometric.Caption = "Hypergeometric distribution"
        Me.MCHypergeometric.Id = "adxRibbonButton_e29e065e29004786ac4b8889d44b2572"
        Me.MCHypergeometric.Image = 16
        Me.MCHypergeometric.ImageList = Me.ImageList32
        Me.MCHypergeometric.ImageTransparentColor = System.Drawing.Color.Transparent
        Me.MCHypergeometric.Ribbons = CType(524288, AddinExpress.MSO.ADXRibbons)
        '
        'MCPoisson
        '
        Me.MCPoisson.Caption = "Poisson distribution"
        Me.MCPoisson.Id = "adxRibbonButton_3770c3be1cca46fa84f33f9385c1200c"
        Me.MCPoisson.Image = 16
        Me.MCPoisson.ImageList = Me.ImageList32
        Me.MCPoisson.ImageTransparentColor = System.Drawing.Color.Transparent
        Me.MCPoisson.Ribbons = CType(524288, AddinExpress.MSO.ADXRibbons)
        '
        'MCUserDefined
        '
        Me.MCUserDefined.Caption = "User-defined distribution"
        Me.MCUserDefined.Id = "adxRibbonButton_5976e48e3e704fa7ac321d9252cf61b3"
        Me.MCUserDefined.Image = 19
        Me.MCUserDefined.ImageList = Me.ImageList32
        Me.MCUserDefined.ImageTransparentColor = System.Drawing.Color.Transparent
        Me.MCUserDefined.Ribbons = CType(524288, AddinExpress.MSO.ADXRibbons)
        '
        'AdxRibbonMenuSeparator2
        '
        Me.AdxRibbonMenuSeparator2.Caption = "Continuous distributions"
        Me.AdxRibbonMenuSeparator2.Id = "adxRibbonMenuSeparator_40d8f7d28ea3435db5aa1aa860811369"
        Me.AdxRibbonMenuSeparator2.Ribbons = CType(524288, AddinExpress.MSO.ADXRibbons)
        '
        'MCBeta
        '
        Me.MCBeta.Caption = "Beta distribution"
        Me.MCBeta.Id = "adxRibbonButton_97623a3cabe04bdb99e8da3152cbdd92"
        Me.MCBeta.Image = 11
        Me.MCBeta.ImageList = Me.ImageList32
        Me.MCBeta.ImageTransparentColor = System.Drawing.Color.Transparent
        Me.MCBeta.Ribbons = CType(524288, AddinExpress.MSO.ADXRibbons)
        '
        'MCCauchy
        '
        Me.MCCauchy.Caption = "Cauchy distribution"
        Me.MCCauchy.Id = "adxRibbonButton_e53559b4c02e430a8c3fcc172cfff605"
        Me.MCCauchy.Image = 11
        Me.MCCauchy.ImageList = Me.ImageList32
        Me.MCCauchy.ImageTransparentColor = System.Drawing.Color.Transparent
        Me.MCCauchy.Ribbons = CType(524288, AddinExpress.MSO.ADXRibbons)
        '
        'MCErlang
        '
        Me.MCErlang.Caption = "Erlang distribution"
        Me.MCErlang.Id = "adxRibbonButton_2df280f6654c434c902ae7442f4c80b3"
        Me.MCErlang.Image = 11
        Me.MCErlang.ImageList = Me.ImageList32
        Me.MCErlang.ImageTransparentColor = System.Drawing.Color.Transparent
        Me.MCErlang.Ribbons = CType(524288, AddinExpress.MSO.ADXRibbons)
        '
        'MCExponential
        '
        Me.MCExponential.Caption = "Exponential distribution"
        Me.MCExponential.Id = "adxRibbonButton_b929b27547e144fabad0f8b84972f9ce"
        Me.MCExponential.Image = 12
        Me.MCExponential.ImageList = Me.ImageList32
        Me.MCExponential.ImageTransparentColor = System.Drawing.Color.Transparent
        Me.MCExponential.Ribbons = CType(524288, AddinExpress.MSO.ADXRibbons)
        '
        'MCGamma
        '
        Me.MCGamma.Caption = "Gamma distribution"
        Me.MCGamma.Id = "adxRibbonButton_4c215c02163f43fe837ac23f2c2cfaa7"
        Me.MCGamma.Image = 11
        Me.MCGamma.ImageList = Me.ImageList32
        Me.MCGamma.ImageTransparentColor = System.Drawing.Color.Transparent
        Me.MCGamma.Ribbons = CType(524288, AddinExpress.MSO.ADXRibbons)
        '
        'MCGeneralPareto
        '
        Me.MCGeneralPareto.Caption = "Generalized Pareto distribution"
        Me.MCGeneralPareto.Id = "adxRibbonButton_ad0513c14bec4fd5a49c8572c1c030fe"
        Me.MCGeneralPareto.Image = 11
        Me.MCGeneralPareto.ImageList = Me.ImageList32
        Me.MCGeneralPareto.ImageTransparentColor = System.Drawing.Color.Transparent
        Me.MCGeneralPareto.Ribbons = CType(524288, AddinExpress.MSO.ADXRibbons)
        '
        'MCGumbel
        '
        Me.MCGumbel.Caption = "Gumbel distribution"
        Me.MCGumbel.Id = "adxRibbonButton_a203a36e4cba49469c6f25b26fee5838"
        Me.MCGumbel.Image = 11
        Me.MCGumbel.ImageList = Me.ImageList32
        Me.MCGumbel.ImageTransparentColor = System.Drawing.Color.Transparent
        Me.MCGumbel.Ribbons = CType(524288, AddinExpress.MSO.ADXRibbons)
        '
        'MCInverseGaussian
        '
        Me.MCInverseGaussian.Caption = "Inverse Gaussian distribution"
        Me.MCInverseGaussian.Id = "adxRibbonButton_b09d5012022f44bd885ee01f3809e408"
        Me.MCInverseGaussian.Image = 11
        Me.MCInverseGaussian.ImageList = Me.ImageList32
        Me.MCInverseGaussian.ImageTransparentColor = System.Drawing.Color.Transparent
        Me.MCInverseGaussian.Ribbons = CType(524288, AddinExpress.MSO.ADXRibbons)
        '
        'MCLaplace
        '
        Me.MCLaplace.Caption = "Laplace distribution"
        Me.MCLaplace.Id = "adxRibbonButton_5356f2a2e22e462cb87fa2dd0a91c91f"
        Me.MCLaplace.Image = 11
        Me.MCLaplace.ImageList = Me.ImageList32
        Me.MCLaplace.ImageTransparentColor = System.Drawing.Color.Transparent
        Me.MCLaplace.Ribbons = CType(524288, AddinExpress.MSO.ADXRibbons)
        '
        'MCLogistic
        '
        Me.MCLogistic.Caption = "Logistic distribution"
        Me.MCLogistic.Id = "adxRibbonButton_4a85b26a2d5340728a0bbd5f4d3cd786"
        Me.MCLogistic.Image = 11
        Me.MCLogistic.ImageList = Me.ImageList32
        Me.MCLogistic.ImageTransparentColor = System.Drawing.Color.Transparent
        Me.MCLogistic.Ribbons = CType(524288, AddinExpress.MSO.ADXRibbons)
        '
        'MCLoglogistic
        '
        Me.MCLoglogistic.Caption = "Loglogistic distribution"
        Me.MCLoglogistic.Id = "adxRibbonButton_7d2bddb331e24078822d9131af417845"
        Me.MCLoglogistic.Image = 11
        Me.MCLoglogistic.ImageList = Me.ImageList32
        Me.MCLoglogistic.ImageTransparentColor = System.Drawing.Color.Transparent
        Me.MCLoglogistic.Ribbons = CType(524288, AddinExpress.MSO.ADXRibbons)
        '
        'MCLognormal
        '
        Me.MCLognormal.Caption = "Lognormal distribution"
        Me.MCLognormal.Id = "adxRibbonButton_ee0ba94f14bd4436b9ccd4df7a346b36"
        Me.MCLognormal.Image = 11
        Me.MCLognormal.ImageList = Me.ImageList32
        Me.MCLognormal.ImageTransparentColor = System.Drawing.Color.Transparent
        Me.MCLognormal.Ribbons = CType(524288, AddinExpress.MSO.ADXRibbons)
        '
        'MCMaxwell
        '
        Me.MCMaxwell.Caption = "Maxwell distribution"
        Me.MCMaxwell.Id = "adxRibbonButton_7f73de885d424b88a57e0a6891ae5012"
        Me.MCMaxwell.Image = 11
        Me.MCMaxwell.ImageList = Me.ImageList32
        Me.MCMaxwell.ImageTransparentColor = System.Drawing.Color.Transparent
        Me.MCMaxwell.Ribbons = CType(524288, AddinExpress.MSO.ADXRibbons)
        '
        'MCPertDistribution
        '
        Me.MCPertDistribution.Caption = "PERT distribution"
        Me.MCPertDistribution.Id = "adxRibbonButton_956bc4554f744ac7b53a82bc15478ea0"
        Me.MCPertDistribution.Image = 11
        Me.MCPertDistribution.ImageList = Me.ImageList32
        Me.MCPertDistribution.ImageTransparentColor = System.Drawing.Color.Transparent
        Me.MCPertDistribution.Ribbons = CType(524288, AddinExpress.MSO.ADXRibbons)
        '
        'MCRaleigh
        '
        Me.MCRaleigh.Caption = "Raleigh distribution"
        Me.MCRaleigh.Id = "adxRibbonButton_ee56f59f412d403cbb8cf498030e1c7e"
        Me.MCRaleigh.Image = 11
        Me.MCRaleigh.ImageList = Me.ImageList32
        Me.MCRaleigh.ImageTransparentColor = System.Drawing.Color.Transparent
        Me.MCRaleigh.Ribbons = CType(524288, AddinExpress.MSO.ADXRibbons)
        '
        'MCTriangular
        '
        Me.MCTriangular.Caption = "Triangular distribution"
        Me.MCTriangular.Id = "adxRibbonButton_8f5e1c122f534944af28bc404e264c55"
        Me.MCTriangular.Image = 14
        Me.MCTriangular.ImageList = Me.ImageList32
        Me.MCTriangular.ImageTransparentColor = System.Drawing.Color.Transparent
        Me.MCTriangular.Ribbons = CType(524288, AddinExpress.MSO.ADXRibbons)
        '
        'MCWeibull
        '
        Me.MCWeibull.Caption = "Weibull distribution"
        Me.MCWeibull.Id = "adxRibbonButton_ef00e06886764147bdffec70304ca56d"
        Me.MCWeibull.Image = 11
        Me.MCWeibull.ImageList = Me.ImageList32
        Me.MCWeibull.ImageTransparentColor = System.Drawing.Color.Transparent
        Me.MCWeibull.Ribbons = CType(524288, AddinExpress.MSO.ADXRibbons)
        '
        'AdxRibbonMenuSeparator4
        '
        Me.AdxRibbonMenuSeparator4.Caption = "Special distributions"
        Me.AdxRibbonMenuSeparator4.Id = "adxRibbonMenuSeparator_31c83d88d6e543f295f0a8f809ec3589"
        Me.AdxRibbonMenuSeparator4.Ribbons = CType(524288, AddinExpress.MSO.ADXRibbons)
        '
        'MCChisquare
        '
        Me.MCChisquare.Caption = "Chi-square distribution"
        Me.MCChisquare.Id = "adxRibbonButton_1010d8d966f049f3ad113739db66278c"
        Me.MCChisquare.Image = 11
        Me.MCChisquare.ImageList = Me.ImageList32
        Me.MCChisquare.ImageTransparentColor = System.Drawing.Color.Transparent
        Me.MCChisquare.Ribbons = CType(524288, AddinExpress.MSO.ADXRibbons)
        '
        'MCFdistribution
        '
        Me.MCFdistribution.Caption = "F distribution"
        Me.MCFdistribution.Id = "adxRibbonButton_19784a336afc48daad6f01f2297c8f58"
        Me.MCFdistribution.Image = 11
        Me.MCFdistribution.ImageList = Me.ImageList32
        Me.MCFdistribution.ImageTransparentColor = System.Drawing.Color.Transparent
        Me.MCFdistribution.Ribbons = CType(524288, AddinExpress.MSO.ADXRibbons)
        '
        'MCStudentT
        '
        Me.MCStudentT.Caption = "Student t distribution"
        Me.MCStudentT.Id = "adxRibbonButton_a755479c8feb4c078437f57926d87daa"
        Me.MCStudentT.Image = 10
        Me.MCStudentT.ImageList = Me.ImageList32
        Me.MCStudentT.ImageTransparentColor = System.Drawing.Color.Transparent
        Me.MCStudentT.Ribbons = CType(524288, AddinExpress.MSO.ADXRibbons)
        '
        'AdxRibbonMenuSeparator3
        '
        Me.AdxRibbonMenuSeparator3.Caption = "Other"
        Me.AdxRibbonMenuSeparator3.Id = "adxRibbonMenuSeparator_57f79c8e6cdd4f14a45ef38e82c4d19e"
        Me.AdxRibbonMenuSeparator3.Ribbons = CType(524288, AddinExpress.MSO.ADXRibbons)
        '
        'MCSampleFromRange
        '
        Me.MCSampleFromRange.Caption = "Sample from range"
        Me.MCSampleFromRange.Id = "adxRibbonButton_ed1a7797ed56478898d069e037e70a01"
        Me.MCSampleFromRange.Image = 18
        Me.MCSampleFromRange.ImageList = Me.ImageList32
        Me.MCSampleFromRange.ImageTransparentColor = System.Drawing.Color.Transparent
        Me.MCSampleFromRange.Ribbons = CType(524288, AddinExpress.MSO.ADXRibbons)
        '
        'MCRunMacro
        '
        Me.MCRunMacro.Caption = "Run VBA macro"
        Me.MCRunMacro.Id = "adxRibbonButton_22f5e4aabf91461a96202b9891f472db"
        Me.MCRunMacro.Image = 20
        Me.MCRunMacro.ImageList = Me.ImageList32
        Me.MCRunMacro.ImageTransparentColor = System.Drawing.Color.Transparent
        Me.MCRunMacro.Ribbons = CType(524288, AddinExpress.MSO.ADXRibbons)
        '
        'MCAddOutput
        '
        Me.MCAddOutput.Caption = "Add output"
        Me.MCAddOutput.Id = "adxRibbonButton_d7c254f30435421ab41b10c72dd79933"
        Me.MCAddOutput.Image = 7
        Me.MCAddOutput.ImageList = Me.ImageList64
        Me.MCAddOutput.ImageTransparentColor = System.Drawing.Color.Transparent
        Me.MCAddOutput.Ribbons = CType(524288, AddinExpress.MSO.ADXRibbons)
        Me.MCAddOutput.Size = AddinExpress.MSO.ADXRibbonXControlSize.adxRibbonXControlSizeLarge
        '
        'AdxRibbonSeparator1
        '
        Me.AdxRibbonSeparator1.Id = "adxRibbonSeparator_8473660a13a0401fb5f9ac9d2d3ebc3d"
        Me.AdxRibbonSeparator1.Ribbons = CType(524288, AddinExpress.MSO.ADXRibbons)
        '
        'MCIterations
        '
        Me.MCIterations.Caption = "Iterations"
        Me.MCIterations.Id = "adxRibbonComboBox_dc50adebe6254579b45d8bbc45f2b46a"
        Me.MCIterations.ImageTransparentColor = System.Drawing.Color.Transparent
        Me.MCIterations.Items.Add(Me.AdxRibbonItem1)
        Me.MCIterations.Items.Add(Me.AdxRibbonItem2)
        Me.MCIterations.Items.Add(Me.AdxRibbonItem3)
        Me.MCIterations.Ribbons = CType(524288, AddinExpress.MSO.ADXRibbons)
        '
        'AdxRibbonItem1
        '
        Me.AdxRibbonItem1.Caption = "1000"
        Me.AdxRibbonItem1.Id = "adxRibbonItem_2cd6f85115df40f08f3066a464e297e3"
        Me.AdxRibbonItem1.ImageTransparentColor = System.Drawing.Color.Transparent
        '
        'AdxRibbonItem2
        '
        Me.AdxRibbonItem2.Caption = "10000"
        Me.AdxRibbonItem2.Id = "adxRibbonItem_a5013bffb1864175b6a124bad75a4f7d"
        Me.AdxRibbonItem2.ImageTransparentColor = System.Drawing.Color.Transparent
        '
        'AdxRibbonItem3
        '
        Me.AdxRibbonItem3.Caption = "100000"
        Me.AdxRibbonItem3.Id = "adxRibbonItem_9131b2ad711a46f3a60e67df2b89dad1"
        Me.AdxRibbonItem3.ImageTransparentColor = System.Drawing.Color.Transparent
        '
        'MCClearOutputList
        '
        Me.MCClearOutputList.Caption = "Clear list of output cells"
        Me.MCClearOutputList.Id = "adxRibbonButton_c5f03248d5374bf3a9ef69cf7d483b81"
        Me.MCClearOutputList.Image = 1
        Me.MCClearOutputList.ImageList = Me.ImageList32
        Me.MCClearOutputList.ImageTransparentColor = System.Drawing.Color.Transparent
        Me.MCClearOutputList.Ribbons = CType(524288, AddinExpress.MSO.ADXRibbons)
        '
        'MCOptions
        '
        Me.MCOptions.Caption = "Monte Carlo options"
        Me.MCOptions.Id = "adxRibbonButton_4fdd19b2e4b74cb5aaf07e4cb809f414"
        Me.MCOptions.Image = 6
        Me.MCOptions.ImageList = Me.ImageList32
        Me.MCOptions.ImageTransparentColor = System.Drawing.Color.Transparent
        Me.MCOptions.Ribbons = CType(524288, AddinExpress.MSO.ADXRibbons)
        '
        'AdxRibbonSeparator2
        '
        Me.AdxRibbonSeparator2.Id = "adxRibbonSeparator_5ca500282a1842e3a8d100851be799a3"
        Me.AdxRibbonSeparator2.Ribbons = CType(524288, AddinExpress.MSO.ADXRibbons)
        '
        'MCSimulate
        '
        Me.MCSimulate.Caption = "Run simulation"
        Me.MCSimulate.Id = "adxRibbonButton_cfe12eb4fdc34f4fb363333af2538c6d"
        Me.MCSimulate.Image = 5
        Me.MCSimulate.ImageList = Me.ImageList64
        Me.MCSimulate.ImageTransparentColor = System.Drawing.Color.Transparent
        Me.MCSimulate.Ribbons = CType(524288, AddinExpress.MSO.ADXRibbons)
        Me.MCSimulate.Size = AddinExpress.MSO.ADXRibbonXControlSize.adxRibbonXControlSizeLarge
        '
        'AdxRibbonGroup1
        '
        Me.AdxRibbonGroup1.Caption = "About"
        Me.AdxRibbonGroup1.Controls.Add(Me.AdxRibbonMenu1)
        Me.AdxRibbonGroup1.Id = "adxRibbonGroup_d6d1db4ba7b644488656a250dc1cd4a7"
        Me.AdxRibbonGroup1.Image = 0
        Me.AdxRibbonGroup1.ImageList = Me.ImageList64
        Me.AdxRibbonGroup1.ImageTransparentColor = System.Drawing.Color.Transparent
        Me.AdxRibbonGroup1.Ribbons = CType(524288, AddinExpress.MSO.ADXRibbons)
        '
        'AdxRibbonMenu1
        '
        Me.AdxRibbonMenu1.Caption = "Info"
        Me.AdxRibbonMenu1.Controls.Add(Me.MCAbout)
        Me.AdxRibbonMenu1.Controls.Add(Me.MCUpdateOnline)
        Me.AdxRibbonMenu1.Controls.Add(Me.MCSendFeedback)
        Me.AdxRibbonMenu1.Id = "adxRibbonMenu_ed6f301db0004b179264fc60b9342ede"
        Me.AdxRibbonMenu1.Image = 0
        Me.AdxRibbonMenu1.ImageList = Me.ImageList64
        Me.AdxRibbonMenu1.ImageTransparentColor = System.Drawing.Color.Transparent
        Me.AdxRibbonMenu1.Ribbons = CType(524288, AddinExpress.MSO.ADXRibbons)
        Me.AdxRibbonMenu1.Size = AddinExpress.MSO.ADXRibbonXControlSize.adxRibbonXControlSizeLarge
        '
        'MCAbout
        '
        Me.MCAbout.Caption = "About Six Sigma Toolbox"
        Me.MCAbout.Id = "adxRibbonButton_70838423e1ec4acbbe9cbf9f8e11fa58"
        Me.MCAbout.Image = 0
        Me.MCAbout.ImageList = Me.ImageList32
        Me.MCAbout.ImageTransparentColor = System.Drawing.Color.Transparent
        Me.MCAbout.Ribbons = CType(524288, AddinExpress.MSO.ADXRibbons)
        '
        'MCUpdateOnline
        '
        Me.MCUpdateOnline.Caption = "Update the software online"
        Me.MCUpdateOnline.Id = "adxRibbonButton_62d3b5e59b484ff7bfea8121057ada17"
        Me.MCUpdateOnline.Image = 9
        Me.MCUpdateOnline.ImageList = Me.ImageList32
        Me.MCUpdateOnline.ImageTransparentColor = System.Drawing.Color.Transparent
        Me.MCUpdateOnline.Ribbons = CType(524288, AddinExpress.MSO.ADXRibbons)
        '
        'MCSendFeedback
        '
        Me.MCSendFeedback.Caption = "Send us feedback"
        Me.MCSendFeedback.Id = "adxRibbonButton_3fb19d27361a43baa1f8569c61d0a230"
        Me.MCSendFeedback.Image = 2
        Me.MCSendFeedback.ImageList = Me.ImageList32
        Me.MCSendFeedback.ImageTransparentColor = System.Drawing.Color.Transparent
        Me.MCSendFeedback.Ribbons = CType(524288, AddinExpress.MSO.ADXRibbons)
        '
        'AdxCommandBar1
        '
        Me.AdxCommandBar1.CommandBarName = "Six Sigma tools"
        Me.AdxCommandBar1.CommandBarTag = "5de8b05e-46b4-4ccf-b5e9-c3f6d8e41ab6"
        Me.AdxCommandBar1.Controls.Add(Me.AdxCommandBarIdentify)
        Me.AdxCommandBar1.Controls.Add(Me.AdxCommandBarDefineInput)
        Me.AdxCommandBar1.Controls.Add(Me.AdxCommandBarAddoutput)
        Me.AdxCommandBar1.Controls.Add(Me.AdxCommandBarIterations)
        Me.AdxCommandBar1.Controls.Add(Me.AdxCommandBarClearAll)
        Me.AdxCommandBar1.Controls.Add(Me.AdxCommandBarOptions)
        Me.AdxCommandBar1.Controls.Add(Me.AdxCommandBarRunSim)
        Me.AdxCommandBar1.Controls.Add(Me.AdxCommandBarAbout)
        Me.AdxCommandBar1.Controls.Add(Me.AdxCommandBarGiveFeedback)
        Me.AdxCommandBar1.Enabled = False
        Me.AdxCommandBar1.SupportedApps = CType(1, AddinExpress.MSO.ADXOfficeHostApp)
        Me.AdxCommandBar1.UpdateCounter = 16
        Me.AdxCommandBar1.Visible = False
        '
        'AdxCommandBarIdentify
        '
        Me.AdxCommandBarIdentify.Caption = "Identify distribution"
        Me.AdxCommandBarIdentify.ControlTag = "c2ac1d52-b498-4956-a3dc-76463fab50c7"
        Me.AdxCommandBarIdentify.Image = 8
        Me.AdxCommandBarIdentify.ImageList = Me.ImageList64
        Me.AdxCommandBarIdentify.ImageTransparentColor = System.Drawing.Color.Transparent
        Me.AdxCommandBarIdentify.UpdateCounter = 4
        '
        'AdxCommandBarDefineInput
        '
        Me.AdxCommandBarDefineInput.Caption = "Define input"
        Me.AdxCommandBarDefineInput.ControlTag = "706fead6-ef1b-4384-8c4b-c0a0b34ddb91"
        Me.AdxCommandBarDefineInput.Image = 3
        Me.AdxCommandBarDefineInput.ImageList = Me.ImageList64
        Me.AdxCommandBarDefineInput.ImageTransparentColor = System.Drawing.Color.Transparent
        Me.AdxCommandBarDefineInput.UpdateCounter = 4
        '
        'AdxCommandBarAddoutput
        '
        Me.AdxCommandBarAddoutput.Caption = "Add cell to record"
        Me.AdxCommandBarAddoutput.ControlTag = "a1b5cd6e-cf6f-4ca7-9f34-288b1192273e"
        Me.AdxCommandBarAddoutput.Image = 7
        Me.AdxCommandBarAddoutput.ImageList = Me.ImageList64
        Me.AdxCommandBarAddoutput.ImageTransparentColor = System.Drawing.Color.Transparent
        Me.AdxCommandBarAddoutput.UpdateCounter = 5
        '
        'AdxCommandBarIterations
        '
        Me.AdxCommandBarIterations.BeginGroup = True
        Me.AdxCommandBarIterations.ControlTag = "b37c49f9-2c35-40ee-973b-8c3404bf2fd9"
        Me.AdxCommandBarIterations.Items.AddRange(New String() {"1000", "10000", "100000"})
        Me.AdxCommandBarIterations.UpdateCounter = 5
        '
        'AdxCommandBarClearAll
        '
        Me.AdxCommandBarClearAll.BeginGroup = True
        Me.AdxCommandBarClearAll.Caption = "Clear list of cells to record"
        Me.AdxCommandBarClearAll.ControlTag = "c1706814-0a3a-45c3-9d2f-6a006ee7fd31"
        Me.AdxCommandBarClearAll.Image = 1
        Me.AdxCommandBarClearAll.ImageList = Me.ImageList64
        Me.AdxCommandBarClearAll.ImageTransparentColor = System.Drawing.Color.Transparent
        Me.AdxCommandBarClearAll.UpdateCounter = 6
        '
        'AdxCommandBarOptions
        '
        Me.AdxCommandBarOptions.Caption = "Options"
        Me.AdxCommandBarOptions.ControlTag = "c6af353b-1126-4cef-a11a-5d49f900ae65"
        Me.AdxCommandBarOptions.Image = 6
        Me.AdxCommandBarOptions.ImageList = Me.ImageList64
        Me.AdxCommandBarOptions.ImageTransparentColor = System.Drawing.Color.Transparent
        Me.AdxCommandBarOptions.UpdateCounter = 4
        '
        'AdxCommandBarRunSim
        '
        Me.AdxCommandBarRunSim.BeginGroup = True
        Me.AdxCommandBarRunSim.Caption = "Run simulation"
        Me.AdxCommandBarRunSim.ControlTag = "ed6e8681-e0db-44a2-a6b9-6dece9ea910a"
        Me.AdxCommandBarRunSim.Image = 5
        Me.AdxCommandBarRunSim.ImageList = Me.ImageList64
        Me.AdxCommandBarRunSim.ImageTransparentColor = System.Drawing.Color.Transparent
        Me.AdxCommandBarRunSim.UpdateCounter = 5
        '
        'AdxCommandBarAbout
        '
        Me.AdxCommandBarAbout.BeginGroup = True
        Me.AdxCommandBarAbout.Caption = "About"
        Me.AdxCommandBarAbout.ControlTag = "a6eebff1-421e-493d-a0b8-60fea5feeac7"
        Me.AdxCommandBarAbout.Image = 0
        Me.AdxCommandBarAbout.ImageList = Me.ImageList64
        Me.AdxCommandBarAbout.ImageTransparentColor = System.Drawing.Color.Transparent
        Me.AdxCommandBarAbout.UpdateCounter = 5
        '
        'AdxCommandBarGiveFeedback
        '
        Me.AdxCommandBarGiveFeedback.Caption = "Give us feedback"
        Me.AdxCommandBarGiveFeedback.ControlTag = "ec623214-6fe7-49cb-8984-52f03557f0ef"
        Me.AdxCommandBarGiveFeedback.Image = 2
        Me.AdxCommandBarGiveFeedback.ImageList = Me.ImageList64
        Me.AdxCommandBarGiveFeedback.ImageTransparentColor = System.Drawing.Color.Transparent
        Me.AdxCommandBarGiveFeedback.UpdateCounter = 4
        '
        'AddinModule
        '
        Me.AddinName = "Six Sigma Toolbox"
        Me.Description = "Six Sigma Toolbox for Microsoft® Excel"
        Me.RegisterForAllUsers = True
        Me.SupportedApps = CType(1, AddinExpress.MSO.ADXOfficeHostApp)

    End Sub

End Class
