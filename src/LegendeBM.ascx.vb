''' <summary>
''' Static legend of the remark mark (column bm) that the sheet generators draw; text in markup.
''' </summary>
Public MustInherit Class LegendeBM
    Inherits System.Web.UI.UserControl
End Class

''' <summary>
''' Static legend of the need mark (column h) that the sheet generators draw; text in markup.
''' </summary>
Public MustInherit Class LegendeHBedarf
    Inherits System.Web.UI.UserControl
End Class
