Imports System.Xml.Serialization

'<xs:complexType name="c_TipoRegimen">
'<xs:annotation>
'  <xs:documentation>Clave de Tipo de Régimen de acuerdo al artículo 27, fracciones I, VI, VII, VIII, IX y XIII de la Ley del Impuesto Sobre la Renta</xs:documentation>
'</xs:annotation>
'<xs:simpleContent>
'  <xs:extension base="cfdi:textoC">
'    <xs:attribute name="clave" type="cfdi:t_ClaveTipoRegimen" use="required">
'      <xs:annotation>
'        <xs:documentation>Columna "A" de c_TipoRegimen</xs:documentation>
'      </xs:annotation>
'    </xs:attribute>
'    <xs:attribute name="descripcion" type="cfdi:t_ImporteTexto">
'      <xs:annotation>
'        <xs:documentation>Columna "B" de c_TipoRegimen</xs:documentation>
'      </xs:annotation>
'    </xs:attribute>
'  </xs:extension>
'</xs:simpleContent>
'</xs:complexType>
<System.Serializable(), _
 System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "2.0.50727.3038"), _
 System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://www.sat.gob.mx/sitio_internet/cfd/catalogos/Nomina")> _
Public Enum c_TipoRegimen

    '''<remarks/>
    <System.Xml.Serialization.XmlEnumAttribute("03")> _
    Item03

    '''<remarks/>
    <System.Xml.Serialization.XmlEnumAttribute("02")> _
    Item02

    '''<remarks/>
    <System.Xml.Serialization.XmlEnumAttribute("04")> _
    Item04

    '''<remarks/>
    <System.Xml.Serialization.XmlEnumAttribute("05")> _
    Item05

    '''<remarks/>
    <System.Xml.Serialization.XmlEnumAttribute("06")> _
    Item06

    '''<remarks/>
    <System.Xml.Serialization.XmlEnumAttribute("07")> _
    Item07

    '''<remarks/>
    <System.Xml.Serialization.XmlEnumAttribute("08")> _
    Item08

    '''<remarks/>
    <System.Xml.Serialization.XmlEnumAttribute("09")> _
    Item09

    '''<remarks/>
    <System.Xml.Serialization.XmlEnumAttribute("10")> _
    Item10

    '''<remarks/>
    <System.Xml.Serialization.XmlEnumAttribute("11")> _
    Item11

    '''<remarks/>
    <System.Xml.Serialization.XmlEnumAttribute("99")> _
    Item99

End Enum

'  <xs:complexType name="c_TipoRelacion">
'<xs:simpleContent>
'  <xs:extension base="cfdi:textoC">
'    <xs:attribute name="clave" type="cfdi:t_ClaveTipoRelacion" use="required"/>
'    <xs:attribute name="descripcion" type="cfdi:t_ImporteTexto"/>
'  </xs:extension>
'</xs:simpleContent>
'</xs:complexType>
<System.Serializable(), _
 System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "2.0.50727.3038"), _
 System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://www.sat.gob.mx/sitio_internet/cfd/catalogos")> _
Public Enum c_TipoRelacion

    '''<remarks/>
    <System.Xml.Serialization.XmlEnumAttribute("01")> _
    Item01

    '''<remarks/>
    <System.Xml.Serialization.XmlEnumAttribute("02")> _
    Item02

    '''<remarks/>
    <System.Xml.Serialization.XmlEnumAttribute("03")> _
    Item03

    '''<remarks/>
    <System.Xml.Serialization.XmlEnumAttribute("04")> _
    Item04

    '''<remarks/>
    <System.Xml.Serialization.XmlEnumAttribute("05")> _
    Item05

    '''<remarks/>
    <System.Xml.Serialization.XmlEnumAttribute("06")> _
    Item06

End Enum

'   <xs:simpleType name="nivelEducativo">
'<xs:annotation>
'  <xs:documentation>Nivel educativo</xs:documentation>
'</xs:annotation>
'<xs:restriction base="xs:string">
'  <xs:enumeration value="Preescolar"/>
'  <xs:enumeration value="Primaria"/>
'  <xs:enumeration value="Secundaria"/>
'  <xs:enumeration value="Profesional técnico"/>
'  <xs:enumeration value="Bachillerato o su equivalente"/>
'</xs:restriction>
'</xs:simpleType>
<System.Serializable(), _
 System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "2.0.50727.3038"), _
 System.Xml.Serialization.XmlTypeAttribute(AnonymousType:=True, [Namespace]:="http://www.sat.gob.mx/iedu")> _
Public Enum instEducativasNivelEducativo

    '''<remarks/>
    Preescolar

    '''<remarks/>
    Primaria

    '''<remarks/>
    Secundaria

    '''<remarks/>
    <System.Xml.Serialization.XmlEnumAttribute("Profesional técnico")> _
    Profesionaltécnico

    '''<remarks/>
    <System.Xml.Serialization.XmlEnumAttribute("Bachillerato o su equivalente")> _
    Bachilleratoosuequivalente

End Enum

'<xs:simpleType name="inmuebleEstado">
'<xs:annotation>
'  <xs:documentation>Estado del inmueble.</xs:documentation>
'</xs:annotation>
'<xs:restriction base="xs:string">
'  <xs:enumeration value="01"/>
'  <xs:enumeration value="02"/>
'  <xs:enumeration value="03"/>
'  <xs:enumeration value="04"/>
'  <xs:enumeration value="05"/>
'  <xs:enumeration value="06"/>
'  <xs:enumeration value="07"/>
'  <xs:enumeration value="08"/>
'  <xs:enumeration value="09"/>
'  <xs:enumeration value="10"/>
'  <xs:enumeration value="11"/>
'  <xs:enumeration value="12"/>
'  <xs:enumeration value="13"/>
'  <xs:enumeration value="14"/>
'  <xs:enumeration value="15"/>
'  <xs:enumeration value="16"/>
'  <xs:enumeration value="17"/>
'  <xs:enumeration value="18"/>
'  <xs:enumeration value="19"/>
'  <xs:enumeration value="20"/>
'  <xs:enumeration value="21"/>
'  <xs:enumeration value="22"/>
'  <xs:enumeration value="23"/>
'  <xs:enumeration value="24"/>
'  <xs:enumeration value="25"/>
'  <xs:enumeration value="26"/>
'  <xs:enumeration value="27"/>
'  <xs:enumeration value="28"/>
'  <xs:enumeration value="29"/>
'  <xs:enumeration value="30"/>
'  <xs:enumeration value="31"/>
'  <xs:enumeration value="32"/>
'</xs:restriction>
'</xs:simpleType>
<System.Serializable(), _
 System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "2.0.50727.3038"), _
 System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://www.sat.gob.mx/servicioparcialconstruccion")> _
Public Enum parcialesconstruccionInmuebleEstado

    '''<remarks/>
    <System.Xml.Serialization.XmlEnumAttribute("01")> _
    Item01

    '''<remarks/>
    <System.Xml.Serialization.XmlEnumAttribute("02")> _
    Item02

    '''<remarks/>
    <System.Xml.Serialization.XmlEnumAttribute("03")> _
    Item03

    '''<remarks/>
    <System.Xml.Serialization.XmlEnumAttribute("04")> _
    Item04

    '''<remarks/>
    <System.Xml.Serialization.XmlEnumAttribute("05")> _
    Item05

    '''<remarks/>
    <System.Xml.Serialization.XmlEnumAttribute("06")> _
    Item06

    '''<remarks/>
    <System.Xml.Serialization.XmlEnumAttribute("07")> _
    Item07

    '''<remarks/>
    <System.Xml.Serialization.XmlEnumAttribute("08")> _
    Item08

    '''<remarks/>
    <System.Xml.Serialization.XmlEnumAttribute("09")> _
    Item09

    '''<remarks/>
    <System.Xml.Serialization.XmlEnumAttribute("10")> _
    Item10

    '''<remarks/>
    <System.Xml.Serialization.XmlEnumAttribute("11")> _
    Item11

    '''<remarks/>
    <System.Xml.Serialization.XmlEnumAttribute("12")> _
    Item12

    '''<remarks/>
    <System.Xml.Serialization.XmlEnumAttribute("13")> _
    Item13

    '''<remarks/>
    <System.Xml.Serialization.XmlEnumAttribute("14")> _
    Item14

    '''<remarks/>
    <System.Xml.Serialization.XmlEnumAttribute("15")> _
    Item15

    '''<remarks/>
    <System.Xml.Serialization.XmlEnumAttribute("16")> _
    Item16

    '''<remarks/>
    <System.Xml.Serialization.XmlEnumAttribute("17")> _
    Item17

    '''<remarks/>
    <System.Xml.Serialization.XmlEnumAttribute("18")> _
    Item18

    '''<remarks/>
    <System.Xml.Serialization.XmlEnumAttribute("19")> _
    Item19

    '''<remarks/>
    <System.Xml.Serialization.XmlEnumAttribute("20")> _
    Item20

    '''<remarks/>
    <System.Xml.Serialization.XmlEnumAttribute("21")> _
    Item21

    '''<remarks/>
    <System.Xml.Serialization.XmlEnumAttribute("22")> _
    Item22

    '''<remarks/>
    <System.Xml.Serialization.XmlEnumAttribute("23")> _
    Item23

    '''<remarks/>
    <System.Xml.Serialization.XmlEnumAttribute("24")> _
    Item24

    '''<remarks/>
    <System.Xml.Serialization.XmlEnumAttribute("25")> _
    Item25

    '''<remarks/>
    <System.Xml.Serialization.XmlEnumAttribute("26")> _
    Item26

    '''<remarks/>
    <System.Xml.Serialization.XmlEnumAttribute("27")> _
    Item27

    '''<remarks/>
    <System.Xml.Serialization.XmlEnumAttribute("28")> _
    Item28

    '''<remarks/>
    <System.Xml.Serialization.XmlEnumAttribute("29")> _
    Item29

    '''<remarks/>
    <System.Xml.Serialization.XmlEnumAttribute("30")> _
    Item30

    '''<remarks/>
    <System.Xml.Serialization.XmlEnumAttribute("31")> _
    Item31

    '''<remarks/>
    <System.Xml.Serialization.XmlEnumAttribute("32")> _
    Item32

End Enum


'- INE  Complemento
' Table is skipped. The content of the table is stored as an xs:sequence in xs:complexType ine.
' <xs:simpleType name="c_ClaveEntidad">
' <xs:annotation>
'    <xs:documentation>Clave de las Entidades Federativas donde se realizan los procesos electorales.</xs:documentation>
'  </xs:annotation>
'  <xs:restriction base="xs:string">
'    <xs:enumeration value="AGU"/>
'    <xs:enumeration value="BCN"/>
'    <xs:enumeration value="BCS"/>
'    <xs:enumeration value="CAM"/>
'    <xs:enumeration value="CHP"/>
'    <xs:enumeration value="CHH"/>
'    <xs:enumeration value="COA"/>
'    <xs:enumeration value="COL"/>
'    <xs:enumeration value="DIF"/>
'    <xs:enumeration value="DUR"/>
'    <xs:enumeration value="GUA"/>
'    <xs:enumeration value="GRO"/>
'    <xs:enumeration value="HID"/>
'    <xs:enumeration value="JAL"/>
'    <xs:enumeration value="MEX"/>
'    <xs:enumeration value="MIC"/>
'    <xs:enumeration value="MOR"/>
'    <xs:enumeration value="NAY"/>
'    <xs:enumeration value="NLE"/>
'    <xs:enumeration value="OAX"/>
'    <xs:enumeration value="PUE"/>
'    <xs:enumeration value="QTO"/>
'    <xs:enumeration value="ROO"/>
'    <xs:enumeration value="SLP"/>
'    <xs:enumeration value="SIN"/>
'    <xs:enumeration value="SON"/>
'    <xs:enumeration value="TAB"/>
'    <xs:enumeration value="TAM"/>
'    <xs:enumeration value="TLA"/>
'    <xs:enumeration value="VER"/>
'    <xs:enumeration value="YUC"/>
'    <xs:enumeration value="ZAC"/>
'  </xs:restriction>
'</xs:simpleType> 
<System.Serializable(), _
 System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "2.0.50727.3038"), _
 System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://www.sat.gob.mx/ine")> _
Public Enum t_ClaveEntidad

    '''<remarks/>
    AGU

    '''<remarks/>
    BCN

    '''<remarks/>
    BCS

    '''<remarks/>
    CAM

    '''<remarks/> 
    CHP

    '''<remarks/>
    CHH

    '''<remarks/>
    COA

    '''<remarks/>
    COL

    '''<remarks/>
    DIF

    '''<remarks/>
    DUR

    '''<remarks/>
    GUA

    '''<remarks/>
    GRO

    '''<remarks/>
    HID

    '''<remarks/>
    JAL

    '''<remarks/>
    MEX

    '''<remarks/>
    MIC

    '''<remarks/>
    MOR

    '''<remarks/>
    NAY

    '''<remarks/>
    NLE

    '''<remarks/>
    OAX

    '''<remarks/>
    PUE

    '''<remarks/>
    QTO

    '''<remarks/>
    ROO

    '''<remarks/>
    SLP

    '''<remarks/>
    SIN

    '''<remarks/>
    SON

    '''<remarks/>
    TAB

    '''<remarks/>
    TAM

    '''<remarks/>
    TLA

    '''<remarks/>
    VER

    '''<remarks/>
    YUC

    '''<remarks/>
    ZAC

End Enum

'- NotariosPublicos 	Complemento 
'<xs:simpleType name="c_EntidadFederativa">
'<xs:annotation>
'  <xs:documentation>Segun Catalog</xs:documentation>
'</xs:annotation>
'<xs:restriction base="xs:string">
'  <xs:enumeration value="01"/>
'  <xs:enumeration value="02"/>
'  <xs:enumeration value="03"/>
'  <xs:enumeration value="04"/>
'  <xs:enumeration value="05"/>
'  <xs:enumeration value="06"/>
'  <xs:enumeration value="07"/>
'  <xs:enumeration value="08"/>
'  <xs:enumeration value="09"/>
'  <xs:enumeration value="10"/>
'  <xs:enumeration value="11"/>
'  <xs:enumeration value="12"/>
'  <xs:enumeration value="13"/>
'  <xs:enumeration value="14"/>
'  <xs:enumeration value="15"/>
'  <xs:enumeration value="16"/>
'  <xs:enumeration value="17"/>
'  <xs:enumeration value="18"/>
'  <xs:enumeration value="19"/>
'  <xs:enumeration value="20"/>
'  <xs:enumeration value="21"/>
'  <xs:enumeration value="22"/>
'  <xs:enumeration value="23"/>
'  <xs:enumeration value="24"/>
'  <xs:enumeration value="25"/>
'  <xs:enumeration value="26"/>
'  <xs:enumeration value="27"/>
'  <xs:enumeration value="28"/>
'  <xs:enumeration value="29"/>
'  <xs:enumeration value="30"/>
'  <xs:enumeration value="31"/>
'  <xs:enumeration value="32"/>
'</xs:restriction>
'</xs:simpleType>
<System.Serializable(), _
 System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "2.0.50727.3038"), _
 System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://www.sat.gob.mx/notariospublicos")> _
Public Enum t_EntidadFederativa

    '''<remarks/>
    <System.Xml.Serialization.XmlEnumAttribute("01")> _
    Item01

    '''<remarks/>
    <System.Xml.Serialization.XmlEnumAttribute("02")> _
    Item02

    '''<remarks/>
    <System.Xml.Serialization.XmlEnumAttribute("03")> _
    Item03

    '''<remarks/>
    <System.Xml.Serialization.XmlEnumAttribute("04")> _
    Item04

    '''<remarks/>
    <System.Xml.Serialization.XmlEnumAttribute("05")> _
    Item05

    '''<remarks/>
    <System.Xml.Serialization.XmlEnumAttribute("06")> _
    Item06

    '''<remarks/>
    <System.Xml.Serialization.XmlEnumAttribute("07")> _
    Item07

    '''<remarks/>
    <System.Xml.Serialization.XmlEnumAttribute("08")> _
    Item08

    '''<remarks/>
    <System.Xml.Serialization.XmlEnumAttribute("09")> _
    Item09

    '''<remarks/>
    <System.Xml.Serialization.XmlEnumAttribute("10")> _
    Item10

    '''<remarks/>
    <System.Xml.Serialization.XmlEnumAttribute("11")> _
    Item11

    '''<remarks/>
    <System.Xml.Serialization.XmlEnumAttribute("12")> _
    Item12

    '''<remarks/>
    <System.Xml.Serialization.XmlEnumAttribute("13")> _
    Item13

    '''<remarks/>
    <System.Xml.Serialization.XmlEnumAttribute("14")> _
    Item14

    '''<remarks/>
    <System.Xml.Serialization.XmlEnumAttribute("15")> _
    Item15

    '''<remarks/>
    <System.Xml.Serialization.XmlEnumAttribute("16")> _
    Item16

    '''<remarks/>
    <System.Xml.Serialization.XmlEnumAttribute("17")> _
    Item17

    '''<remarks/>
    <System.Xml.Serialization.XmlEnumAttribute("18")> _
    Item18

    '''<remarks/>
    <System.Xml.Serialization.XmlEnumAttribute("19")> _
    Item19

    '''<remarks/>
    <System.Xml.Serialization.XmlEnumAttribute("20")> _
    Item20

    '''<remarks/>
    <System.Xml.Serialization.XmlEnumAttribute("21")> _
    Item21

    '''<remarks/>
    <System.Xml.Serialization.XmlEnumAttribute("22")> _
    Item22

    '''<remarks/>
    <System.Xml.Serialization.XmlEnumAttribute("23")> _
    Item23

    '''<remarks/>
    <System.Xml.Serialization.XmlEnumAttribute("24")> _
    Item24

    '''<remarks/>
    <System.Xml.Serialization.XmlEnumAttribute("25")> _
    Item25

    '''<remarks/>
    <System.Xml.Serialization.XmlEnumAttribute("26")> _
    Item26

    '''<remarks/>
    <System.Xml.Serialization.XmlEnumAttribute("27")> _
    Item27

    '''<remarks/>
    <System.Xml.Serialization.XmlEnumAttribute("28")> _
    Item28

    '''<remarks/>
    <System.Xml.Serialization.XmlEnumAttribute("29")> _
    Item29

    '''<remarks/>
    <System.Xml.Serialization.XmlEnumAttribute("30")> _
    Item30

    '''<remarks/>
    <System.Xml.Serialization.XmlEnumAttribute("31")> _
    Item31

    '''<remarks/>
    <System.Xml.Serialization.XmlEnumAttribute("32")> _
    Item32

End Enum
