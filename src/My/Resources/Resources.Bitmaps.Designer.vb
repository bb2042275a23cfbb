Option Strict On
Option Explicit On


Namespace My.Resources
    
    Partial Friend Module Resources

        '''<summary>
        '''  查找 System.Drawing.Bitmap 类型的本地化资源。
        '''</summary>
        Friend ReadOnly Property SelectDatabase7() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("SelectDatabase7", resourceCulture)
                Return CType(obj, System.Drawing.Bitmap)
            End Get
        End Property

        '''<summary>
        '''  查找 System.Drawing.Bitmap 类型的本地化资源。
        '''</summary>
        Friend ReadOnly Property SelectDatabase8() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("SelectDatabase8", resourceCulture)
                Return CType(obj, System.Drawing.Bitmap)
            End Get
        End Property

        '''<summary>
        '''  查找 System.Drawing.Bitmap 类型的本地化资源。
        '''</summary>
        Friend ReadOnly Property SelectDatabase9() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("SelectDatabase9", resourceCulture)
                Return CType(obj, System.Drawing.Bitmap)
            End Get
        End Property

        '''<summary>
        '''  查找 System.Drawing.Bitmap 类型的本地化资源。
        '''</summary>
        Friend ReadOnly Property SelectSqlserverDialog_2() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("SelectSqlserverDialog_2", resourceCulture)
                Return CType(obj, System.Drawing.Bitmap)
            End Get
        End Property

        '''<summary>
        '''  查找 System.Drawing.Bitmap 类型的本地化资源。
        '''</summary>
        Friend ReadOnly Property SelectSqlserverDialog_blue() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("SelectSqlserverDialog_blue", resourceCulture)
                Return CType(obj, System.Drawing.Bitmap)
            End Get
        End Property

        '''<summary>
        '''  查找 System.Drawing.Bitmap 类型的本地化资源。
        '''</summary>
        Friend ReadOnly Property SelectSqlserverDialog_gr() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("SelectSqlserverDialog_gr", resourceCulture)
                Return CType(obj, System.Drawing.Bitmap)
            End Get
        End Property
    End Module
End Namespace
