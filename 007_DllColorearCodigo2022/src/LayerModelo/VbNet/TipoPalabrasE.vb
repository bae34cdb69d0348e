Namespace LayerModelo.VbNet

    ''' <summary>
    ''' Kind of a word or fragment found by the colorers. FabricaColores maps each kind to its
    ''' colour; None is a word not yet analysed.
    ''' </summary>
    Public Enum TipoPalabrasE
        None
        ComentarioNormal
        ComentarioXml
        PalabraClave
        PalabraClaveDeControl
        PalabraClaveOperador
        ParentesisApertura
        TextoNormal
        ParentesisCierre
        TextoEntreComillas
        UnaComillaDoble
        UnEspacio
        UnPunto
        UnaComa
        UnaEntidad
        Html5Etiqueta
        Html5Atributo
        Html5Evento
        JavastriptEtiqueta
        XamlAngulitos
        XamlAtributoClave
        XamlAtributoValor
        XamlAtributoSeparador
        XamlComentario
        XamlComillaDoble
        XamlEtiqueta
        XamlTexto
    End Enum

End Namespace
