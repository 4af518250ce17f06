''' <summary>
''' Module of assembly-wide names for a maintenance option: two Excel workbook file names, a data
''' attribute name, registry key paths and value names, an install-date value name, an image folder
''' name, and two string arrays, one of ten license key strings and one of text file names. It holds
''' no methods and no logic, so there is no call order to keep; code elsewhere in the assembly reads
''' these members directly, since module members need no qualifier. Only the two arrays are fields
''' rather than constants, which makes them the module's only mutable state.
''' </summary>
Module modMainteOptionConst

    '--------------------------------------------------------------------------------
    'ÅÑÇîÆà¤Ìà¤ê’è‹`
    '--------------------------------------------------------------------------------
    ''ÅÑÇî‘ÎAEŠÇ—îÆàîñì«ž¯®³îñ

    Friend Const CG_MAINTENANCE_OPTION_RISK_MATRIX As String = "SOxOptionRisk.xlsx"          'Á½¸Þ®³îñ
    ''' <summary>
    ''' Unlike the risk workbook name above, this one ends in .xlsm, the Excel format that can carry
    ''' macros, so code that opens or checks either file depends on the exact extension given here.
    ''' Renaming either workbook means changing its string here, extension included.
    ''' </summary>
    Friend Const CG_MAINTENANCE_OPTION_CONTROL_MATRIX As String = "SOxOptionControl.xlsm"    'Á½¸Þ®³îñ
    '' ½Ð½ÄÑÏ¶ÞÝ®¤Á¬ÞØŒ^
    Friend Const CG_DEFINITION_MAINTE_OPTION_ATTRIBUTE As String = "mainteoptdata"          'ÅÑÇî‘Î‘ÛÙÀÞ²“Ç‚Ýƒf[^
    ' ׸ŞÚÌ§ÑÜ‘›[
    Friend CG_LICENSE_KEY As String() = {"<LICENSE_KEY_01>",
                                         "<LICENSE_KEY_02>",
                                         "<LICENSE_KEY_03>",
                                         "<LICENSE_KEY_04>",
                                         "<LICENSE_KEY_05>",
                                         "<LICENSE_KEY_06>",
                                         "<LICENSE_KEY_07>",
                                         "<LICENSE_KEY_08>",
                                         "<LICENSE_KEY_09>",
                                         "<LICENSE_KEY_10>"}
    ' iGrafxÚðÚ°„vÛÌ§²ÄÝ
    Friend Const CG_LICENSE_REGISTORY_KEY As String = "Software\iGrafx\FlowCharter\SoxPlusAdministratorKit"
    ' iGrafx½Ð½ÄÑÏ¶Ô°Îß½
    Friend Const CG_LICENSE_REGISTORY_NAME As String = "OptionKey"
    ' iGrafx½Ð½ÄÑÏ¶Ô°Î
    Friend Const CG_LICENSE_SET_DATE_REGISTORY_NAME As String = "KeySetDate"

    ' ÁÝÂÊß°Ù¯¸
    Friend Const CG_INSTALL_SETTING As String = "SOFTWARE\iGrafx\SoxPlusAdmin"
    ''' <summary>
    ''' Value name paired with the CG_INSTALL_SETTING key path, which is separate from the license
    ''' key path and differs from it in casing ("SOFTWARE" against "Software"). Windows registry key
    ''' names are case-insensitive, so that casing does not change which key is meant. Neither path
    ''' starts with a hive, so the code that opens them decides which root key they sit under.
    ''' </summary>
    Friend Const CG_INSTALL_DATE_NAME As String = "IDT"
    ''' <summary>
    ''' A bare folder name with no separators, so it only becomes a path once joined to a base
    ''' directory. The file array below cannot be a constant, because Visual Basic allows no Const
    ''' arrays, so like the license key array it is a Friend field whose elements any code in the
    ''' assembly can reassign. Its names follow one pattern for the Activity, ControlCSA,
    ''' ControlDesign, ControlLast and ControlOperation prefixes: a base file, Detail1 to Detail10,
    ''' DetailIT1 to DetailIT10, and an IT file; five single files close the list.
    ''' </summary>
    Friend Const CG_MAINTE_OPTION_IMAGE_DIR As String = "maint_images"

    ' ÅÑÇî‘ÎÌïª²ÙÌßÄÞ×
    Friend CG_MAINT_OPTION_FILES As String() = {
        "ActivityEvaluation.txt",
        "ActivityEvaluationDetail1.txt",
        "ActivityEvaluationDetail2.txt",
        "ActivityEvaluationDetail3.txt",
        "ActivityEvaluationDetail4.txt",
        "ActivityEvaluationDetail5.txt",
        "ActivityEvaluationDetail6.txt",
        "ActivityEvaluationDetail7.txt",
        "ActivityEvaluationDetail8.txt",
        "ActivityEvaluationDetail9.txt",
        "ActivityEvaluationDetail10.txt",
        "ActivityEvaluationDetailIT1.txt",
        "ActivityEvaluationDetailIT2.txt",
        "ActivityEvaluationDetailIT3.txt",
        "ActivityEvaluationDetailIT4.txt",
        "ActivityEvaluationDetailIT5.txt",
        "ActivityEvaluationDetailIT6.txt",
        "ActivityEvaluationDetailIT7.txt",
        "ActivityEvaluationDetailIT8.txt",
        "ActivityEvaluationDetailIT9.txt",
        "ActivityEvaluationDetailIT10.txt",
        "ActivityEvaluationIT.txt",
        "ControlCSAEvaluation.txt",
        "ControlCSAEvaluationDetail1.txt",
        "ControlCSAEvaluationDetail2.txt",
        "ControlCSAEvaluationDetail3.txt",
        "ControlCSAEvaluationDetail4.txt",
        "ControlCSAEvaluationDetail5.txt",
        "ControlCSAEvaluationDetail6.txt",
        "ControlCSAEvaluationDetail7.txt",
        "ControlCSAEvaluationDetail8.txt",
        "ControlCSAEvaluationDetail9.txt",
        "ControlCSAEvaluationDetail10.txt",
        "ControlCSAEvaluationDetailIT1.txt",
        "ControlCSAEvaluationDetailIT2.txt",
        "ControlCSAEvaluationDetailIT3.txt",
        "ControlCSAEvaluationDetailIT4.txt",
        "ControlCSAEvaluationDetailIT5.txt",
        "ControlCSAEvaluationDetailIT6.txt",
        "ControlCSAEvaluationDetailIT7.txt",
        "ControlCSAEvaluationDetailIT8.txt",
        "ControlCSAEvaluationDetailIT9.txt",
        "ControlCSAEvaluationDetailIT10.txt",
        "ControlCSAEvaluationIT.txt",
        "ControlDesignEvaluation.txt",
        "ControlDesignEvaluationDetail1.txt",
        "ControlDesignEvaluationDetail2.txt",
        "ControlDesignEvaluationDetail3.txt",
        "ControlDesignEvaluationDetail4.txt",
        "ControlDesignEvaluationDetail5.txt",
        "ControlDesignEvaluationDetail6.txt",
        "ControlDesignEvaluationDetail7.txt",
        "ControlDesignEvaluationDetail8.txt",
        "ControlDesignEvaluationDetail9.txt",
        "ControlDesignEvaluationDetail10.txt",
        "ControlDesignEvaluationDetailIT1.txt",
        "ControlDesignEvaluationDetailIT2.txt",
        "ControlDesignEvaluationDetailIT3.txt",
        "ControlDesignEvaluationDetailIT4.txt",
        "ControlDesignEvaluationDetailIT5.txt",
        "ControlDesignEvaluationDetailIT6.txt",
        "ControlDesignEvaluationDetailIT7.txt",
        "ControlDesignEvaluationDetailIT8.txt",
        "ControlDesignEvaluationDetailIT9.txt",
        "ControlDesignEvaluationDetailIT10.txt",
        "ControlDesignEvaluationIT.txt",
        "ControlLastEvaluation.txt",
        "ControlLastEvaluationDetail1.txt",
        "ControlLastEvaluationDetail2.txt",
        "ControlLastEvaluationDetail3.txt",
        "ControlLastEvaluationDetail4.txt",
        "ControlLastEvaluationDetail5.txt",
        "ControlLastEvaluationDetail6.txt",
        "ControlLastEvaluationDetail7.txt",
        "ControlLastEvaluationDetail8.txt",
        "ControlLastEvaluationDetail9.txt",
        "ControlLastEvaluationDetail10.txt",
        "ControlLastEvaluationDetailIT1.txt",
        "ControlLastEvaluationDetailIT2.txt",
        "ControlLastEvaluationDetailIT3.txt",
        "ControlLastEvaluationDetailIT4.txt",
        "ControlLastEvaluationDetailIT5.txt",
        "ControlLastEvaluationDetailIT6.txt",
        "ControlLastEvaluationDetailIT7.txt",
        "ControlLastEvaluationDetailIT8.txt",
        "ControlLastEvaluationDetailIT9.txt",
        "ControlLastEvaluationDetailIT10.txt",
        "ControlLastEvaluationIT.txt",
        "ControlOperationEvaluation.txt",
        "ControlOperationEvaluationDetail1.txt",
        "ControlOperationEvaluationDetail2.txt",
        "ControlOperationEvaluationDetail3.txt",
        "ControlOperationEvaluationDetail4.txt",
        "ControlOperationEvaluationDetail5.txt",
        "ControlOperationEvaluationDetail6.txt",
        "ControlOperationEvaluationDetail7.txt",
        "ControlOperationEvaluationDetail8.txt",
        "ControlOperationEvaluationDetail9.txt",
        "ControlOperationEvaluationDetail10.txt",
        "ControlOperationEvaluationDetailIT1.txt",
        "ControlOperationEvaluationDetailIT2.txt",
        "ControlOperationEvaluationDetailIT3.txt",
        "ControlOperationEvaluationDetailIT4.txt",
        "ControlOperationEvaluationDetailIT5.txt",
        "ControlOperationEvaluationDetailIT6.txt",
        "ControlOperationEvaluationDetailIT7.txt",
        "ControlOperationEvaluationDetailIT8.txt",
        "ControlOperationEvaluationDetailIT9.txt",
        "ControlOperationEvaluationDetailIT10.txt",
        "ControlOperationEvaluationIT.txt",
        "DiagramEvaluation.txt",
        "MethodCSA.txt",
        "MethodDesign.txt",
        "MethodOperation.txt",
        "RiskEvaluation.txt"}

End Module
