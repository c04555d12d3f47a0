Imports System.Xml.Serialization

Namespace COMDataStructures.AllocateCart
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "4.6.1055.0"),
     System.SerializableAttribute(),
     System.Diagnostics.DebuggerStepThroughAttribute(),
     System.ComponentModel.DesignerCategoryAttribute("code"),
     Xml.Serialization.XmlTypeAttribute(AnonymousType:=True)>
    Partial Public Class ALLOCATE_CART


        ''' <summary>
        ''' Eine eindeutige 3-stellige Kundennummer, die die Konstante "999" enthält.
        ''' </summary>
        <XmlAttribute>
        Public Property HEAD_MANDATOR As String
        <XmlAttribute>
        Public Property HEAD_GENERATOR_ID As String
        <XmlAttribute>
        Public Property HEAD_GENERATOR_INFO As String
        ''' <summary>
        ''' Eine eindeutige Kennung des Quellmandanten für diese DAT-Datei, z.B. NC
        ''' </summary>
        <XmlAttribute>
        Public Property HEAD_SOURCE As String
        ''' <summary>
        ''' WorkshopID in der Form: mainCustomerId-subCustomerId
        ''' <para>Die WorkshopID um zu identifizieren, welche die kommunizierende Werkstatt ist.
        ''' Dies benötigt WinTecDoc beim Aufrufen der Preisabfrage,
        ''' um konfigurierte Händler nach Qualifier auch wirklich bei allen Artikeln
        ''' anzuzeigen.
        ''' (Achtung logische, nicht physikalische ID!!)
        ''' </para>
        ''' </summary>
        <XmlAttribute>
        Public Property HEAD_SOURCEKEY As String
        <XmlAttribute>
        Public Property HEAD_GENERATION_DATE As String
        <XmlAttribute>
        Public Property HEAD_TRANSFER_START As String
        ''' <summary>
        ''' Das Zieldokument: es gibt 3 Parameter:
        ''' <list type="bullet">
        ''' <item><description>Back = Der Auftrag wurde in NEW CATALOGUE abgeschlossen.</description></item>
        ''' <item><description>Cancel = de Auftrag wurde in NEW CATALOGUE nicht abgeschlossen, aber bearbeitet, z.B. Nutzungsdatum aktualisiert.</description></item>
        ''' </list>
        ''' Für direkte Anfragen von NC aus: Invoice, immer als Rechnung
        ''' </summary>
        <XmlAttribute>
        Public Property HEAD_DESTINATION As String

        Public Property URL As String

        Public Property TECDOC_ACTIVE As String

        Public Property OWN_NUMBERING_ACTIVE As String
        ''' <summary>
        ''' Keine Anzahlung, beschreibt das Fälligkeitsdatum.
        ''' </summary>
        <XmlAttribute>
        Public Property DOSSIER_DUEDATE As String


        Public Property DOSSIER_CUSTOMER_ORDER_NUMBER As String

        Public Property DOSSIER_CUSTOMER_INFO As DOSSIER_CUSTOMER_INFO
    End Class

    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "4.6.1055.0"),
     System.SerializableAttribute(),
     System.Diagnostics.DebuggerStepThroughAttribute(),
     System.ComponentModel.DesignerCategoryAttribute("code"),
     Xml.Serialization.XmlTypeAttribute(AnonymousType:=True)>
    Partial Public Class DOSSIER_CUSTOMER_INFO

        <XmlAttribute>
        Public Property FLAG_IS_KBA_RELEVANT As String

        Public Property FAHRGEST_ACTIVE As String

        Public Property FAHRGEST_VINNR As String

                                Public Property FAHRGEST_E_KBA_NR As String

                                Public Property FAHRGEST_E_KBA_NR2 As String

                                Public Property FAHRGEST_E_KBA_NR3 As String

                                Public Property FAHRGEST_E_KBA_HERST_NR As String


        Public Property FAHRGEST_E_KBA_UMSCHL_NR As String

        Public Property FAHRGEST_E_KBA_UMSCHL_NR2 As String

        Public Property FAHRGEST_E_KBA_UMSCHL_NR3 As String


        Public Property FAHRGEST_E_KZ As String


        Public Property FAHRGEST_E_CH_TYP As String


        Public Property FAHRGEST_E_TYP As String


        Public Property FAHRGEST_E_HANDELSBEZ As String


        Public Property FAHRGEST_E_KM_STAND As String


        Public Property FAHRGEST_E_KM_ART As String


        Public Property FAHRGEST_E_DATUM_ZULASSUNG As String


        Public Property FAHRGEST_E_DATUM_ZUL_ART As String

        Public Property FAHRGEST_E_PS_LEISTUNG As String


        Public Property FAHRGEST_E_KW_LEISTUNG As String


        Public Property FAHRGEST_E_HUBRAUM As String


        Public Property FAHRGEST_E_MOT_TYP As String


        Public Property FAHRGEST_E_M_KENNBUCHS As String


        Public Property FAHRGEST_E_AT_NATCODE As String


        Public Property FAHRGEST_E_AT_NATCODE_ZEIT As String


        Public Property FAHRGEST_E_ZUL_BESITZ As String


        Public Property FAHRGEST_E_ZUL_BESITZ_ZEIT As String


        Public Property FAHRGEST_E_HERSTELLER As String


        Public Property FAHRGEST_E_ST_KZ_FHRG As String


        Public Property FAHRGEST_E_VINNR_MANUELL As String


        Public Property FAHRGEST_E_ZUL_LAND As String


        Public Property FAHRGEST_E_ZUL_NUTZUNG As String


        Public Property FAHRGEST_E_HERST_KZ_HSN As String


        Public Property FAHRGEST_E_TYP_KZ_TSN As String


        Public Property FAHRGEST_E_SICH_KZ_DSN As String


        Public Property FAHRGEST_E_MODELL_VA_KZ As String


        Public Property FAHRGEST_E_MODELL_RI_KZ As String


        Public Property FAHRGEST_E_MODELL_VA_KZ_FE_TOP As String

        Public Property FAHRGEST_E_MODELL_RI_KZ_FE_TOP As String


        Public Property FAHRGEST_E_VORB_MODELL_VA_KZ As String


        Public Property FAHRGEST_E_VORB_MODELL_RI_KZ As String


        Public Property FAHRGEST_E_VORB_MODELL_VA_KZ_FE_TOP As String


        Public Property FAHRGEST_E_VORB_MODELL_RI_KZ_FE_TOP As String


        Public Property FAHRGEST_E_MODELL_JAHR_BIS As String


        Public Property FAHRGEST_E_MODELL_MONAT_BIS As String


        Public Property FAHRGEST_E_MODELL_TEXT_OHNE_ZAH As String


        Public Property FAHRGEST_E_TYP_TEXT_OHNE_ZAH As String


        Public Property FAHRGEST_E_GETR_LADE_TEXT_OHNE_ZAH As String


        Public Property FAHRGEST_E_AKTIV As String


        Public Property FAHRGEST_E_WHF_CODE As String


        Public Property FAHRGEST_E_WHF_CODE_V As String


        Public Property FAHRGEST_E_WHF_CODE_M As String


        Public Property FAHRGEST_E_AB_DATUM_ZUL As String


        Public Property FAHRGEST_E_BIS_DATUM_ZUL As String

        Public Property FAHRGEST_E_FZG_KLAS As String

        Public Property FAHRGEST_E_GETR_LADE As String


        Public Property FAHRGEST_E_GET_ST_TEXT_OHNE_ZAH As String


        Public Property FAHRGEST_E_GET_ST_VORG_KLARTEXT As String


        Public Property FAHRGEST_E_VORSCHRIFT As String


        Public Property FAHRGEST_E_VORSCHRIFT_KLARTEXT As String


        Public Property FAHRGEST_E_VORSCHRIFT_ZUFAHRFA_KLARTEXT As String


        Public Property FAHRGEST_E_ABMESSUNG As String


        Public Property FAHRGEST_E_ACHSLAS As String


        Public Property FAHRGEST_E_OBER_KONSTR As String


        Public Property FAHRGEST_E_AUFB_TEXT As String


        Public Property FAHRGEST_E_VORS_FEDERSPEICHE_HAND As String


        Public Property FAHRGEST_E_SCH_TEXT_OHNE_ZAH As String

        Public Property FAHRGEST_E_MODELL_TEXT_MIT_ZAH As String


        Public Property FAHRGEST_E_VER_TEXT_OHNE_ZAH As String


        Public Property FAHRGEST_E_BREMS_TEXT_OHNE_ZAH As String


        Public Property FAHRGEST_E_SO_AUSST_TEXT_OHNE_ZAH As String


        Public Property FAHRGEST_E_ELEKTRIK_OHNE_ZAH As String


        Public Property FAHRGEST_E_KLEID_TEXT_OHNE_ZAH As String

        Public Property FAHRGEST_E_KAROSSERIE_MIT_ZAHL_TXT As String


        Public Property FAHRGEST_E_KFZ_TEIL_TEXT_OHNE_ZAH As String


        Public Property FAHRGEST_E_BAUMUSTER As String

        Public Property FAHRGEST_E_VORB_BAUMUSTER As String

        Public Property FAHRGEST_E_VARIANTE As String


        Public Property FAHRGEST_E_FAHRWERK As String

        Public Property FAHRGEST_E_ACHSE_TEXT As String


        Public Property FAHRGEST_E_FEDER_DAEMPF_TEXT As String

                            Public Property FAHRGEST_E_HUBRAUM_AENDERUNG As String
                                Public Property FAHRGEST_E_KW_AENDERUNG As String

                                Public Property FAHRGEST_E_PS_AENDERUNG As String

                                Public Property FAHRGEST_E_ZUSATZ_BEZEICH As String

                                Public Property FAHRGEST_E_BAUART_MOTOR_FLAG As String

                                Public Property FAHRGEST_E_MOTORKENNBUCHSTABE As String

                                Public Property FAHRGEST_E_GRUPPENZIFFER As String

                                Public Property FAHRGEST_E_GRUPPENZIFFER2 As String

                                Public Property FAHRGEST_E_ANTRIEBEFLAG As String

                                Public Property FAHRGEST_E_HALTERZAHL As String

        <XmlAttribute>
        Public Property FLAG_IS_KBA_BUILD_YEAR As String

                                Public Property FAHRGEST_E_KBA_STATUS As String

        Public Property FAHRGEST_HZ_VORNAME As String

                                Public Property FAHRGEST_HZ_NAME1 As String

                                Public Property FAHRGEST_HZ_NAME2 As String

                                Public Property FAHRGEST_HZ_NAME3 As String
        Public Property FAHRGEST_HZ_KUNDENNUMMER As String
        Public Property FAHRGEST_HZ_ORT As String
        Public Property FAHRGEST_HZ_STRASSE As String
        Public Property FAHRGEST_HZ_TEL_VORW As String
        Public Property FAHRGEST_HZ_TEL_NUMMER As String


    End Class

End Namespace
