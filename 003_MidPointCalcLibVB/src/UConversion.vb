' Declares a set of named Integer selectors for unit conversions; it holds no conversion logic,
' and its members are numbered implicitly from zero in declaration order.
Imports System.Runtime.CompilerServices

Imports System

Imports System.Threading.Thread
''' <summary>
''' No member has an explicit value, so inserting or reordering one renumbers every later member and
''' changes any stored integer.
''' </summary>
Public Enum UConversion
    Celcius_To_Fahrenheit
    Fahrenheit_To_Celcius
    Kelvin_To_Fahrenheit
    Fahrenheit_To_Kelvin
    ''' <summary>
    ''' K_To_F and F_To_K get their own values, 4 and 5, distinct from Kelvin_To_Fahrenheit (2) and
    ''' Fahrenheit_To_Kelvin (3).
    ''' </summary>
    K_To_F
    F_To_K
    Celcius_To_Kelvin
    Kelvin_To_Celcius
    Rankine_To_Celcius
    Celcius_To_Rankine
    Kelvin_To_Rankine
    Rankine_To_Kelvin
    M3Kg_To_Ft3lb
    Ft3LB_To_M3Kg
    KgM3_To_Lbft3
    Bar_To_Psi
    Psi_To_Bar
    KJKG_To_BTULB
    BTULB_To_KJKG
    KJKGK_To_BTULBR
    BTULBR_To_KJKGK
    MS_To_FTSEC
    FTSEC_To_MS
    Watt_To_KiloWatt
    KiloWatt_To_Watt
    KiloWatt_To_BTUH
    BTUH_To_KW
    W_To_BTUH
    BTUH_To_W
    BTUH_To_kCalh
    kCalh_To_BTUH
    M3S_To_CFTH
    CFTH_To_M3S
    EER_To_COP
    COP_To_EER
    LBS_To_KGS
    LBS_To_KGH
    KGS_To_LBS

    ''' <summary>
    ''' The blank line does not break the numbering: KGS_To_LBS is 37 and LBH_To_KGS is 38.
    ''' </summary>
    LBH_To_KGS
    LBH_To_GS
    KGS_To_LBH
    GS_TO_LBH
    KGH_To_LBH
    PSI_To_PA
    PSI_To_MPA
    MPA_To_PSI
    PA_To_PSI
    GPM_To_M3H
    Mils_To_mm
    mm_To_Mils
    in_to_mm
    mm_To_in
    oz_to_liter
    liter_to_oz
    cuin_to_cucm
    cuft_to_cumt
    Ft_to_M
    Ft2_to_M2
    M_to_Ft
    Ft_to_cm
    U_to_SImode
    modeSI_to_U
    R_to_SImode
    cm_To_inches
    WMK_To_BTUHFtF
    UPAS_To_LBMFTS
    N_To_LBFFT
    D_To_LBMFT3
    JMOLK_To_BTULBMR
    ''' <summary>
    ''' As the last member, CM2_to_FT2 is 69.
    ''' </summary>
    CM2_to_FT2
End Enum
