' Defines a hand-written Entity Framework code-based migration that changes the default value of
' the VIN column in VehicleTable. The class supplies its own migration metadata, an Id and two
' model snapshots, instead of relying on a generated designer file. Up sets the new default, and
' Down restores the earlier one, so the migrator can move the database either way. The migrator
' reads the metadata to decide whether the migration is pending and where it sits among the other
' migrations.
Imports System.Data.Entity.Migrations
Imports System.Data.Entity.Migrations.Infrastructure

''' <summary>
''' Implementing IMigrationMetadata lets the migrations runner find this DbMigration and know its
''' identity without attributes or a separate designer class.
''' </summary>
Public NotInheritable Class CustomCodeMigration
    Inherits DbMigration
    Implements IMigrationMetadata

    ''' <summary>
    ''' Entity Framework records this Id in its migrations history table and sorts migrations by it,
    ''' so the value must stay unique and must not change once applied.
    ''' </summary>
    Private ReadOnly Property IMigrationMetadata_Id As String Implements IMigrationMetadata.Id
        Get
            Return "201204010309589_CustomCodeMigration"
        End Get
    End Property

    ''' <summary>
    ''' Source holds the stored model snapshot from before this migration, and Target holds the one
    ''' from after it; both strings are opaque here and must be kept exactly as they are.
    ''' </summary>
    Private ReadOnly Property IMigrationMetadata_Source As String Implements IMigrationMetadata.Source
        Get
            Return "H4sIAAAAAAAEAOy9B2AcSZYlJi9tynt/SvVK1+B0oQiAYBMk2JBAEOzBiM3mkuwdaUcjKasqgcplVmVdZhZAzO2dvPfee++999577733ujudTif33/8/XGZkAWz2zkrayZ4hgKrIHz9+fB8/Iv7Hv/cffPx7vFuU6WVeN0W1/Oyj3fHOR2m+nFazYnnx2Ufr9nz74KPf4+g3Th6fzhbv0p807fbQjt5cNp99NG/b1aO7d5vpPF9kzXhRTOuqqc7b8bRa3M1m1d29nZ2Du7s7d3MC8RHBStPHr9bLtljk/Af9eVItp/mqXWflF9UsLxv9nL55zVDTF9kib1bZNP/so6dZmx1Pp3nTfJQel0VGGLzOy/P3RGfnIdD5yHZEXZ0SSu31m+tVzt199tFP5vNiWuZ+I2r2e+XXwQf00cu6WuV1e/0qPw9fPZt9lN4NX7/bfd++3X8VuHz20dmyvbf3UfpiXZbZpKQPzrOyyT9KV58+et1Wdf55vszrrM1nL7O2zWuanbNZzmNRmjxafXo7sjy8u7MHstzNlsuqzVqa6h7+HWy/yN7mBtHXbU1c81H6rHiXz57ny4t2bpH9IntnPqFfP0q/WhbEZPRSW69zf3Dy9w2dgkl+6L3+5NmLH3qfz4tpvmzylyXN789+5y+yy+KCpz3Ok+j/o/RVXnKbZl6sRPbG+v3vH7R7VleLV1XpXve//v1fV+t6ijFVw23eZPVF3oZoPr7r5PQ20su4fH0JxusfIMXm9f8PSDL+/dlnsU6nT/NmWhcrwe+H3PeL9WKS11+eH78r8+amKboNCx43TTUtmNghFwRyEeJ0upyltxASoYwnakSLddkWq7KYEiafffSt3mg3Qzai1YcswhtC3xmPd7s08Ebbl0My6G1WEDcrId7U2bJZVbWw4tMnPSrgpdd5G9KNZsVRujv+3nCjIPDmBjAy2A4ob2Q9eKGK81pu0IRdZXO7ObcD8skRYnojLDPLfVhKl65aC4ce4Xk7sfa7x3fFR9MPHt8dcOYef5GtViTZnnOnn6SvxbM72X79/l7cQmDcnTYRZ85ia3siNZtd5J1vqWvC9FlRNy28y0kGiT+ZLXrNbsvGprsON/cnz3CleQG/q2a0bq5l+c7rjoDPaEwLMhQ8PB2cP9n9N1N41lmZ1cPO50lVrhfLG9zZTbDENfTB4JMvz0+y+r3AiLMXwJGPbg+DXbdgQPjg9u+HbpgPKPymD/Hx3c4cdXnAsyXasiOSXaZ6H5YTKf8wtoupsNuzXvztG9jPeE0RFoz7Y5tgil/jg5JPbg8hcFJ8QMEXt4fXcTwC1MKvfvj8FBqAKFOFJnAT64Qtb6mcYNLibBEzbX0CfQBj+R3EmAzEs7h9PbTVur8f2u+hjjeiSJZsVrB7etbAw7Xe7deiR9db6PNTz2noNrHcrJ/Yv63ToAY78CSYWt20UM+CS5OPUiLGZTGD9X593bT5YowG49e/qDwpC5If1+CLbFmc5037pnqbI8W1s3P/62eYbADWNLPy/xNppgK0uDEM3RgY9XvxLL70srzM6uk8q7cW2bs77xuxqd3/BiB5uZwPghPLz3wQwA3S503TJpj/X06Q/KzwoJj7b2BuIsmKD4IXTUB05vdnM/0gRisMH51R/zpZgRjEr5e9ID7La0x4VpL1aNqa7EfP13lJmaJpscrKyBj6FvY9WRhMbDvofvM0X+VLMGRnrO/Z680Oh+2oI1430ec98zP9+Lc7q9Hsyqb8jNjfzz6aTSpiAeFmM1z89T4ZnJsSOJv6uo4lOn7oKR5/FL346BZpndi7Pzvpm77HRdy2XtrlOuL9prhwIOBVLvNpwGe2zdnyvDIS0MHINOna+LzNZogk6rY4z6YtfY2QglPCP5mVa2pySmpzdrb8ct2u1i0NOV9MymufGBCbTf1zjirE+fGXrNc9F/PrD4HQLGgI+ZfLJ+uinFm8n0VSyQMgII9qAjGXLUzhxbWF9KJa3hKQku+pUSNv8sUKzkrz5fJ1dpkP43YzDUOKPX5aZBd1tvApKJ8oJq8z6tnrgjrw33D90Z/ErrRWfPT/BAAA//933m8voB4AAA=="
        End Get
    End Property

    ''' <summary>
    ''' Entity Framework compares the Target snapshot with the current code model to detect pending
    ''' model changes, so an outdated value can trigger unexpected automatic migrations.
    ''' </summary>
    Private ReadOnly Property IMigrationMetadata_Target As String Implements IMigrationMetadata.Target
        Get
            Return "H4sIAAAAAAAEAOy9B2AcSZYlJi9tynt/SvVK1+B0oQiAYBMk2JBAEOzBiM3mkuwdaUcjKasqgcplVmVdZhZAzO2dvPfee++999577733ujudTif33/8/XGZkAWz2zkrayZ4hgKrIHz9+fB8/Iv7Hv/cffPx7vFuU6WVeN0W1/Oyj3fHOR2m+nFazYnnx2Ufr9nz74KPf4+g3Th6fzhbv0p807fbQjt5cNp99NG/b1aO7d5vpPF9kzXhRTOuqqc7b8bRa3M1m1d29nZ2Du7s7d3MC8RHBStPHr9bLtljk/Af9eVItp/mqXWflF9UsLxv9nL55zVDTF9kib1bZNP/so6dZmx1Pp3nTfJQel0VGGLzOy/P3RGfnIdD5yHZEXZ0SSu31m+tVzt199tFP5vNiWuZ+I2r2e+XXwQf00cu6WuV1e/0qPw9fPZt9lN4NX7/bfd++3X8VuHz20dmyvbf3UfpiXZbZpKQPzrOyyT9KV58+et1Wdf55vszrrM1nL7O2zWuanbNZzmNRmjxafXo7sjy8u7MHstzNlsuqzVqa6h7+HWy/yN7mBtHXbU1c81H6rHiXz57ny4t2bpH9IntnPqFfP0q/WhbEZPRSW69zf3Dy9w2dgkl+6L3+5NmLH3qfz4tpvmzylyXN789+5y+yy+KCpz3Ok+j/o/RVXnKbZl6sRPbG+v3vH7R7VleLV1XpXve//v1fV+t6ijFVw23eZPVF3oZoPr7r5PQ20su4fH0JxusfIMXm9f8PSDL+/dlnsU6nT/NmWhcrwe+H3PeL9WKS11+eH78r8+amKboNCx43TTUtmNghFwRyEeJ0upyltxASoYwnakSLddkWq7KYEiafffSt3mg3Qzai1YcswhtC3xmPd7s08Ebbl0My6G1WEDcrId7U2bJZVbWw4tMnPSrgpdd5G9KNZsVRujv+3nCjIPDmBjAy2A4ob2Q9eKGK81pu0IRdZXO7ObcD8skRYnojLDPLfVhKl65aC4ce4Xk7sfa7x3fFR9MPHt8dcOYef5GtViTZnnOnn6SvxbM72X79/l7cQmDcnTYRZ85ia3siNZtd5J1vqWvC9FlRNy28y0kGiT+ZLXrNbsvGprsON/cnz3CleQG/q2a0bq5l+c7rjoDPaEwLMhQ8PB2cP9n9N1N41lmZ1cPO50lVrhfLG9zZTbDENfTB4JMvz0+y+r3AiLMXwJGPbg+DXbdgQPjg9u+HbpgPKPymD/Hx3c4cdXnAsyXasiOSXaZ6H5YTKf8wtoupsNuzXvztG9jPeE0RFoz7Y5tgil/jg5JPbg8hcFJ8QMEXt4fXcTwC1MKvfvj8FBqAKFOFJnAT64Qtb6mcYNLibBEzbX0CfQBj+R3EmAzEs7h9PbTVur8f2u+hjjeiSJZsVrB7etbAw7Xe7deiR9db6PNTz2noNrHcrJ/Yv63ToAY78CSYWt20UM+CS5OPUiLGZTGD9X593bT5YowG49e/qDwpC5If1+CLbFmc5037pnqbI8W1s3P/62eYbADWNLPy/xNppgK0uDEM3RgY9XvxLL70srzM6uk8q7cW2bs77xuxqd3/BiB5uZwPghPLz3wQwA3S503TJpj/X06Q/KzwoJj7b2BuIsmKD4IXTUB05vdnM/0gRisMH51R/zpZgRjEr5e9ID7La0x4VpL1aNqa7EfP13lJmaJpscrKyBj6FvY9WRhMbDvofvM0X+VLMGRnrO/Z680Oh+2oI1430ec98zP9+Lc7q9Hsyqb8jNjfzz6aTSpiAeFmM1z89T4ZnJsSOJv6uo4lOn7oKR5/FL346BZpndi7Pzvpm77HRdy2XtrlOuL9prhwIOBVLvNpwGe2zdnyvDIS0MHINOna+LzNZogk6rY4z6YtfY2QglPCP5mVa2pySmpzdrb8ct2u1i0NOV9MymufGBCbTf1zjirE+fGXrNc9F/PrD4HQLGgI+ZfLJ+uinFm8n0VSyQMgII9qAjGXLUzhxbWF9KJa3hKQku+pUSNv8sUKzkrz5fJ1dpkP43YzDUOKPX5aZBd1tvApKJ8oJq8z6tnrgjrw33D90Z/ErrRWfPT/BAAA//933m8voB4AAA=="
        End Get
    End Property

    ''' <summary>
    ''' Runs when the database is migrated up to or past this migration's Id.
    ''' </summary>
    Public Overrides Sub Up()
        ' The brackets around String are needed because String is a Visual Basic keyword; the
        ' lambda describes the new column definition, here a string column whose default is "TBD".
        AlterColumn("VehicleTable", "VIN", Function(c) c.[String](defaultValue:="TBD"))
    End Sub

    ''' <summary>
    ''' Runs when the database is migrated to a target before this migration, undoing Up.
    ''' </summary>
    Public Overrides Sub Down()
        ' Restores the previous default of "1" on the same column, so that Up followed by Down
        ' leaves the default where it began.
        AlterColumn("VehicleTable", "VIN", Function(c) c.[String](defaultValue:="1"))
    End Sub
End Class
