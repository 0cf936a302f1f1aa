-- 人事基础信息管理 database: tables, seed rows, stored procedures and functions (SQL Server T-SQL).
-- Batches are separated by GO.
CREATE TABLE [dbo].[members] (
	[id] [int] IDENTITY (1, 1) NOT NULL,
	[name] nvarchar(50) NOT NULL,
	[pid] nvarchar(50) NULL,
	[warrant] ntext NULL,
	CONSTRAINT [PK_members] PRIMARY KEY CLUSTERED ([id]) ON [PRIMARY]
) ON [PRIMARY]
GO
CREATE TABLE [dbo].[pconfig] (
	[id] [int] IDENTITY (1, 1) NOT NULL,
	[configxml] ntext NULL,
	[codeitemstructchanged] bit NULL,
	CONSTRAINT [PK_pconfig] PRIMARY KEY CLUSTERED ([id]) ON [PRIMARY]
) ON [PRIMARY]
GO
CREATE TABLE [dbo].[b_fieldtype] (
	[id] int NOT NULL,
	[typecname] nvarchar(20) NOT NULL,
	[type] nvarchar(20) NULL,
	[length] int NULL,
	[decimal] int NULL,
	[smalltype] nvarchar(10) NULL,
	CONSTRAINT [PK_b_fieldtype] PRIMARY KEY CLUSTERED ([id]) ON [PRIMARY],
	CONSTRAINT [IX_b_fieldtype_typecname] UNIQUE ([typecname])
) ON [PRIMARY]
GO
CREATE TABLE [dbo].[codecollect] (
	[id] [int] IDENTITY (1, 1) NOT NULL,
	[pid] int NULL,
	[code] nvarchar(20) NULL,
	[name] nvarchar(50) NULL,
	[fieldtype] nvarchar(20) NULL,
	[length] int NULL,
	[cdecimal] int NULL,
	[cdefault] nvarchar(100) NULL,
	[allownull] bit NULL,
	[nullable] bit NULL,
	[istree] bit NULL,
	[listitem] ntext NULL,
	[colorder] int NULL,
	[flag] int NULL,
	[defaultval] nvarchar(100) NULL,
	CONSTRAINT [PK_codecollect] PRIMARY KEY CLUSTERED ([id]) ON [PRIMARY]
) ON [PRIMARY]
GO
CREATE TABLE [dbo].[conditionopera] (
	[id] [int] IDENTITY (1, 1) NOT NULL,
	[opera] nvarchar(20) NULL,
	[cname] nvarchar(20) NULL,
	[strtype] nvarchar(50) NULL,
	[corder] int NULL,
	CONSTRAINT [PK_conditionopera] PRIMARY KEY CLUSTERED ([id]) ON [PRIMARY]
) ON [PRIMARY]
GO
CREATE TABLE [dbo].[relate] (
	[id] [int] IDENTITY (1, 1) NOT NULL,
	[unittype] int NULL,
	[relastring] nvarchar(200) NULL,
	[trigname] nvarchar(100) NULL,
	[origfld] nvarchar(20) NULL,
	[destfld] nvarchar(20) NULL,
	CONSTRAINT [PK_relate] PRIMARY KEY CLUSTERED ([id]) ON [PRIMARY]
) ON [PRIMARY]
GO
CREATE TABLE [dbo].[codeitem] (
	[id] [int] IDENTITY (1, 1) NOT NULL,
	[pid] int NULL,
	[collectid] int NULL,
	[code] nvarchar(20) NULL,
	[name] nvarchar(50) NULL,
	[cptr] bit NULL,
	[fullpath] nvarchar(200) NULL,
	[flag] int NULL,
	CONSTRAINT [PK_codeitem] PRIMARY KEY CLUSTERED ([id]) ON [PRIMARY]
) ON [PRIMARY]
GO
CREATE PROCEDURE [zg_codeitem_selectall]

AS
SELECT
	[id],
	[pid],
	[collectid],
	[code],
	[name],
	[cptr],
	[fullpath],
	[flag]
FROM 	[codeitem]

GO
CREATE PROCEDURE [zg_codeitem_delete]
	@id	int
AS
DELETE [codeitem]
WHERE	[id] = @id
GO
CREATE PROCEDURE [zg_codeitem_update]
	@id	int,
	@pid	int,
	@collectid	int,
	@code	nvarchar(20),
	@name	nvarchar(50),
	@cptr	bit,
	@fullpath	nvarchar(200),
	@flag	int
AS
IF @id Is Null
	return -1
UPDATE [codeitem] SET
	[pid] = @pid,
	[collectid] = @collectid,
	[code] = @code,
	[name] = @name,
	[cptr] = @cptr,
	[fullpath] = @fullpath,
	[flag] = @flag
WHERE	[id] = @id
GO
CREATE PROCEDURE [zg_codeitem_insert]
	@pid	int,
	@collectid	int,
	@code	nvarchar(20),
	@name	nvarchar(50),
	@cptr	bit,
	@fullpath	nvarchar(200),
	@flag	int
AS
INSERT INTO [codeitem] (
	[pid],
	[collectid],
	[code],
	[name],
	[cptr],
	[fullpath],
	[flag])
Values (
	@pid,
	@collectid,
	@code,
	@name,
	@cptr,
	@fullpath,
	@flag)
SELECT id,
	[pid],
	[collectid],
	[code],
	[name],
	[cptr],
	[fullpath],
	[flag] FROM [codeitem] WHERE id=@@IDENTITY
GO
CREATE TABLE [dbo].[structitem] (
	[id] [int] IDENTITY (1, 1) NOT NULL,
	[pid] int NULL,
	[fname] nvarchar(20) NULL,
	[fcname] nvarchar(50) NULL,
	[ftype] nvarchar(20) NULL,
	[flen] int NULL,
	[fdec] int NULL,
	[collectid] int NULL,
	[dispmember] nvarchar(100) NULL,
	[data] ntext NULL,
	[checkrule] nvarchar(200) NULL,
	[formula] nvarchar(500) NULL,
	[defaultval] nvarchar(100) NULL,
	[nullable] bit NULL,
	[funique] bit NULL,
	[isstop] bit NULL,
	[memo] ntext NULL,
	CONSTRAINT [PK_structitem] PRIMARY KEY CLUSTERED ([id]) ON [PRIMARY],
	CONSTRAINT [IX_structitem_fname] UNIQUE ([fname])
) ON [PRIMARY]
GO
CREATE PROCEDURE [zg_structitem_selectall]

AS
SELECT
	[id],
	[pid],
	[fname],
	[fcname],
	[ftype],
	[flen],
	[fdec],
	[collectid],
	[dispmember],
	[data],
	[checkrule],
	[formula],
	[defaultval],
	[nullable],
	[funique],
	[isstop],
	[memo]
FROM 	[structitem]

GO
CREATE PROCEDURE [zg_structitem_delete]
	@id	int
AS
DELETE [structitem]
WHERE	[id] = @id
GO
CREATE PROCEDURE [zg_structitem_update]
	@id	int,
	@pid	int,
	@fname	nvarchar(20),
	@fcname	nvarchar(50),
	@ftype	nvarchar(20),
	@flen	int,
	@fdec	int,
	@collectid	int,
	@dispmember	nvarchar(100),
	@data	ntext,
	@checkrule	nvarchar(200),
	@formula	nvarchar(500),
	@defaultval	nvarchar(100),
	@nullable	bit,
	@funique	bit,
	@isstop	bit,
	@memo	ntext
AS
IF @id Is Null
	return -1
UPDATE [structitem] SET
	[pid] = @pid,
	[fname] = @fname,
	[fcname] = @fcname,
	[ftype] = @ftype,
	[flen] = @flen,
	[fdec] = @fdec,
	[collectid] = @collectid,
	[dispmember] = @dispmember,
	[data] = @data,
	[checkrule] = @checkrule,
	[formula] = @formula,
	[defaultval] = @defaultval,
	[nullable] = @nullable,
	[funique] = @funique,
	[isstop] = @isstop,
	[memo] = @memo
WHERE	[id] = @id
GO
CREATE PROCEDURE [zg_structitem_insert]
	@pid	int,
	@fname	nvarchar(20),
	@fcname	nvarchar(50),
	@ftype	nvarchar(20),
	@flen	int,
	@fdec	int,
	@collectid	int,
	@dispmember	nvarchar(100),
	@data	ntext,
	@checkrule	nvarchar(200),
	@formula	nvarchar(500),
	@defaultval	nvarchar(100),
	@nullable	bit,
	@funique	bit,
	@isstop	bit,
	@memo	ntext
AS
INSERT INTO [structitem] (
	[pid],
	[fname],
	[fcname],
	[ftype],
	[flen],
	[fdec],
	[collectid],
	[dispmember],
	[data],
	[checkrule],
	[formula],
	[defaultval],
	[nullable],
	[funique],
	[isstop],
	[memo])
Values (
	@pid,
	@fname,
	@fcname,
	@ftype,
	@flen,
	@fdec,
	@collectid,
	@dispmember,
	@data,
	@checkrule,
	@formula,
	@defaultval,
	@nullable,
	@funique,
	@isstop,
	@memo)
SELECT id,
	[pid],
	[fname],
	[fcname],
	[ftype],
	[flen],
	[fdec],
	[collectid],
	[dispmember],
	[data],
	[checkrule],
	[formula],
	[defaultval],
	[nullable],
	[funique],
	[isstop],
	[memo] FROM [structitem] WHERE id=@@IDENTITY
GO
CREATE TABLE [dbo].[views] (
	[id] [int] IDENTITY (1, 1) NOT NULL,
	[name] nvarchar(50) NULL,
	[collect] nvarchar(50) NULL,
	[isstop] bit NULL,
	[body] ntext NULL,
	CONSTRAINT [PK_views] PRIMARY KEY CLUSTERED ([id]) ON [PRIMARY],
	CONSTRAINT [IX_views_name] UNIQUE ([name])
) ON [PRIMARY]
GO
CREATE PROCEDURE [zg_views_selectall]

AS
SELECT
	[id],
	[name],
	[collect],
	[isstop],
	[body]
FROM 	[views]

GO
CREATE PROCEDURE [zg_views_delete]
	@id	int
AS
DELETE [views]
WHERE	[id] = @id
GO
CREATE PROCEDURE [zg_views_update]
	@id	int,
	@name	nvarchar(50),
	@collect	nvarchar(50),
	@isstop	bit,
	@body	ntext
AS
IF @id Is Null
	return -1
UPDATE [views] SET
	[name] = @name,
	[collect] = @collect,
	[isstop] = @isstop,
	[body] = @body
WHERE	[id] = @id
GO
CREATE PROCEDURE [zg_views_insert]
	@name	nvarchar(50),
	@collect	nvarchar(50),
	@isstop	bit,
	@body	ntext
AS
INSERT INTO [views] (
	[name],
	[collect],
	[isstop],
	[body])
Values (
	@name,
	@collect,
	@isstop,
	@body)
SELECT id,
	[name],
	[collect],
	[isstop],
	[body] FROM [views] WHERE id=@@IDENTITY
GO
CREATE TABLE [dbo].[formulas] (
	[id] [int] IDENTITY (1, 1) NOT NULL,
	[collect] nvarchar(50) NULL,
	[fname] nvarchar(100) NULL,
	[fmemo] nvarchar(200) NULL,
	[returntype] nvarchar(10) NULL,
	[body] ntext NULL,
	CONSTRAINT [PK_formulas] PRIMARY KEY CLUSTERED ([id]) ON [PRIMARY]
) ON [PRIMARY]
GO
CREATE PROCEDURE [zg_formulas_selectall]

AS
SELECT
	[id],
	[collect],
	[fname],
	[fmemo],
	[returntype],
	[body]
FROM 	[formulas]

GO
CREATE PROCEDURE [zg_formulas_delete]
	@id	int
AS
DELETE [formulas]
WHERE	[id] = @id
GO
CREATE PROCEDURE [zg_formulas_update]
	@id	int,
	@collect	nvarchar(50),
	@fname	nvarchar(100),
	@fmemo	nvarchar(200),
	@returntype	nvarchar(10),
	@body	ntext
AS
IF @id Is Null
	return -1
UPDATE [formulas] SET
	[collect] = @collect,
	[fname] = @fname,
	[fmemo] = @fmemo,
	[returntype] = @returntype,
	[body] = @body
WHERE	[id] = @id
GO
CREATE PROCEDURE [zg_formulas_insert]
	@collect	nvarchar(50),
	@fname	nvarchar(100),
	@fmemo	nvarchar(200),
	@returntype	nvarchar(10),
	@body	ntext
AS
INSERT INTO [formulas] (
	[collect],
	[fname],
	[fmemo],
	[returntype],
	[body])
Values (
	@collect,
	@fname,
	@fmemo,
	@returntype,
	@body)
SELECT id,
	[collect],
	[fname],
	[fmemo],
	[returntype],
	[body] FROM [formulas] WHERE id=@@IDENTITY
GO
CREATE TABLE [dbo].[conditions] (
	[id] [int] IDENTITY (1, 1) NOT NULL,
	[name] nvarchar(50) NULL,
	[collect] nvarchar(50) NULL,
	[body] ntext NULL,
	[isstop] bit NULL,
	[unittype] int NULL,
	CONSTRAINT [PK_conditions] PRIMARY KEY CLUSTERED ([id]) ON [PRIMARY]
) ON [PRIMARY]
GO
CREATE PROCEDURE [zg_conditions_selectall]

AS
SELECT
	[id],
	[name],
	[collect],
	[body],
	[isstop],
	[unittype]
FROM 	[conditions]

GO
CREATE PROCEDURE [zg_conditions_delete]
	@id	int
AS
DELETE [conditions]
WHERE	[id] = @id
GO
CREATE PROCEDURE [zg_conditions_update]
	@id	int,
	@name	nvarchar(50),
	@collect	nvarchar(50),
	@body	ntext,
	@isstop	bit,
	@unittype	int
AS
IF @id Is Null
	return -1
UPDATE [conditions] SET
	[name] = @name,
	[collect] = @collect,
	[body] = @body,
	[isstop] = @isstop,
	[unittype] = @unittype
WHERE	[id] = @id
GO
CREATE PROCEDURE [zg_conditions_insert]
	@name	nvarchar(50),
	@collect	nvarchar(50),
	@body	ntext,
	@isstop	bit,
	@unittype	int
AS
INSERT INTO [conditions] (
	[name],
	[collect],
	[body],
	[isstop],
	[unittype])
Values (
	@name,
	@collect,
	@body,
	@isstop,
	@unittype)
SELECT id,
	[name],
	[collect],
	[body],
	[isstop],
	[unittype] FROM [conditions] WHERE id=@@IDENTITY
GO
CREATE TABLE [dbo].[calculations] (
	[id] [int] IDENTITY (1, 1) NOT NULL,
	[name] nvarchar(50) NULL,
	[collect] nvarchar(50) NULL,
	[body] ntext NULL,
	[isstop] bit NULL,
	[simple] numeric(18,0) NULL,
	CONSTRAINT [PK_calculations] PRIMARY KEY CLUSTERED ([id]) ON [PRIMARY],
	CONSTRAINT [IX_calculations_name] UNIQUE ([name])
) ON [PRIMARY]
GO
CREATE PROCEDURE [zg_calculations_selectall]

AS
SELECT
	[id],
	[name],
	[collect],
	[body],
	[isstop],
	[simple]
FROM 	[calculations]

GO
CREATE PROCEDURE [zg_calculations_delete]
	@id	int
AS
DELETE [calculations]
WHERE	[id] = @id
GO
CREATE PROCEDURE [zg_calculations_update]
	@id	int,
	@name	nvarchar(50),
	@collect	nvarchar(50),
	@body	ntext,
	@isstop	bit,
	@simple	numeric(18,0)
AS
IF @id Is Null
	return -1
UPDATE [calculations] SET
	[name] = @name,
	[collect] = @collect,
	[body] = @body,
	[isstop] = @isstop,
	[simple] = @simple
WHERE	[id] = @id
GO
CREATE PROCEDURE [zg_calculations_insert]
	@name	nvarchar(50),
	@collect	nvarchar(50),
	@body	ntext,
	@isstop	bit,
	@simple	numeric(18,0)
AS
INSERT INTO [calculations] (
	[name],
	[collect],
	[body],
	[isstop],
	[simple])
Values (
	@name,
	@collect,
	@body,
	@isstop,
	@simple)
SELECT id,
	[name],
	[collect],
	[body],
	[isstop],
	[simple] FROM [calculations] WHERE id=@@IDENTITY
GO
CREATE TABLE [dbo].[A01] (
	[id] [int] IDENTITY (1, 1) NOT NULL ,
	status int not null CONSTRAINT DF_A01_status default 0,
	[A0101] nvarchar(50) NULL,
	[A0102] nvarchar(50) NULL,
	[A0103] datetime NULL,
	[A0104] int NULL,
	[A0105] numeric(18,2) NULL,
	[A0106] int NULL,
	[A0107] image NULL,
	[A0108] image NULL,
	[A0109] ntext NULL,
	[A0110] bit NULL,
	[e0342] image NULL,
	[e0343] image NULL,
	CONSTRAINT [pk_A01] PRIMARY KEY  CLUSTERED ([id])  ON [PRIMARY]
) ON [PRIMARY]
GO
CREATE TABLE [dbo].[A02] (
	[id] [int] IDENTITY (1, 1) NOT NULL ,
	[pid] [int] NOT NULL ,
	status int not null CONSTRAINT DF_A02_status default 0,
	[A0201] nvarchar(50) NULL,
	[A0202] datetime NULL,
	[A0203] nvarchar(50) NULL,
	[A0204] numeric(18,2) NULL,
	CONSTRAINT [pk_A02] PRIMARY KEY  CLUSTERED ([id])  ON [PRIMARY]
) ON [PRIMARY]
GO
-- a code item's full path is the ids from the top, each followed by '-'; cptr marks a parent
CREATE TRIGGER tr_codeitem_path ON codeitem FOR insert, update, delete
AS
IF update(pid)
BEGIN
	UPDATE codeitem SET fullpath = CAST(id AS varchar(10)) + '-' WHERE pid = 0 AND ISNULL(fullpath, '') <> CAST(id AS varchar(10)) + '-'
	WHILE EXISTS (SELECT c.id FROM codeitem c INNER JOIN codeitem p ON p.id = c.pid WHERE ISNULL(c.fullpath, '') <> p.fullpath + CAST(c.id AS varchar(10)) + '-')
		UPDATE codeitem SET fullpath = p.fullpath + CAST(codeitem.id AS varchar(10)) + '-' FROM codeitem p
		WHERE p.id = codeitem.pid AND ISNULL(codeitem.fullpath, '') <> p.fullpath + CAST(codeitem.id AS varchar(10)) + '-'
END
UPDATE codeitem SET cptr = CASE WHEN EXISTS (SELECT c.id FROM codeitem c WHERE c.pid = codeitem.id) THEN 1 ELSE 0 END
WHERE ISNULL(cptr, 0) <> CASE WHEN EXISTS (SELECT c.id FROM codeitem c WHERE c.pid = codeitem.id) THEN 1 ELSE 0 END
GO
-- seed rows ------------------------------------------------------------------------------------
INSERT INTO b_fieldtype (id, typecname, type, length, decimal, smalltype) VALUES (1, N'单行文字', 'varchar', 50, 0, N'字符')
INSERT INTO b_fieldtype (id, typecname, type, length, decimal, smalltype) VALUES (2, N'多行文字', 'ntext', 16, 0, N'字符')
INSERT INTO b_fieldtype (id, typecname, type, length, decimal, smalltype) VALUES (3, N'整数', 'int', 4, 0, N'数字')
INSERT INTO b_fieldtype (id, typecname, type, length, decimal, smalltype) VALUES (4, N'小数', 'numeric', 18, 2, N'数字')
INSERT INTO b_fieldtype (id, typecname, type, length, decimal, smalltype) VALUES (5, N'日期', 'datetime', 8, 0, N'日期')
INSERT INTO b_fieldtype (id, typecname, type, length, decimal, smalltype) VALUES (7, N'复选框', 'bit', 1, 0, N'布尔')
INSERT INTO b_fieldtype (id, typecname, type, length, decimal, smalltype) VALUES (8, N'选项', 'varchar', 50, 0, N'字符')
INSERT INTO b_fieldtype (id, typecname, type, length, decimal, smalltype) VALUES (9, N'从代码中选择', 'int', 4, 0, N'ID')
INSERT INTO b_fieldtype (id, typecname, type, length, decimal, smalltype) VALUES (11, N'图片', 'image', 16, 0, N'')
INSERT INTO b_fieldtype (id, typecname, type, length, decimal, smalltype) VALUES (12, N'文档', 'image', 16, 0, N'')
GO
SET IDENTITY_INSERT codecollect ON
INSERT INTO codecollect (id, pid, code, name, istree, colorder, flag) VALUES (1, -1, 'XB', N'性别', 0, 1, 1)
INSERT INTO codecollect (id, pid, code, name, istree, colorder, flag) VALUES (1155, -1, 'BM', N'部门', 1, 2, 1155)
INSERT INTO codecollect (id, pid, code, name, istree, colorder, flag) VALUES (1221, -2, 'UNITTYPE', N'单位类型属性', 0, 1, 0)
INSERT INTO codecollect (id, pid, code, name, istree, colorder, flag) VALUES (1180, -2, 'TABLE', N'信息集属性', 0, 2, 0)
INSERT INTO codecollect (id, pid, code, name, istree, colorder, flag) VALUES (1187, -2, 'FIELD', N'信息项属性', 0, 3, 0)
SET IDENTITY_INSERT codecollect OFF
INSERT INTO codecollect (pid, code, name, fieldtype, length, colorder, flag) VALUES (1, 'code', N'代码', N'单行文字', 20, 1, 0)
INSERT INTO codecollect (pid, code, name, fieldtype, length, colorder, flag) VALUES (1, 'name', N'名称', N'单行文字', 50, 2, 0)
INSERT INTO codecollect (pid, code, name, fieldtype, length, colorder, flag) VALUES (1155, 'code', N'代码', N'单行文字', 20, 1, 0)
INSERT INTO codecollect (pid, code, name, fieldtype, length, colorder, flag) VALUES (1155, 'name', N'名称', N'单行文字', 50, 2, 0)
INSERT INTO codecollect (pid, code, name, fieldtype, colorder, flag, nullable) VALUES (1221, 'fcname', N'名称', N'单行文字', 1, 0, 0)
INSERT INTO codecollect (pid, code, name, fieldtype, colorder, flag, nullable) VALUES (1221, 'memo', N'说明', N'多行文字', 2, 0, 1)
INSERT INTO codecollect (pid, code, name, fieldtype, colorder, flag, nullable) VALUES (1221, 'isstop', N'停用', N'复选框', 3, 0, 1)
INSERT INTO codecollect (pid, code, name, fieldtype, colorder, flag, nullable) VALUES (1180, 'fcname', N'名称', N'单行文字', 1, 0, 0)
INSERT INTO codecollect (pid, code, name, fieldtype, colorder, flag, nullable) VALUES (1180, 'memo', N'说明', N'多行文字', 2, 0, 1)
INSERT INTO codecollect (pid, code, name, fieldtype, colorder, flag, nullable) VALUES (1180, 'isstop', N'停用', N'复选框', 3, 0, 1)
INSERT INTO codecollect (pid, code, name, fieldtype, colorder, flag, nullable) VALUES (1187, 'fname', N'字段名', N'单行文字', 1, 0, 0)
INSERT INTO codecollect (pid, code, name, fieldtype, colorder, flag, nullable) VALUES (1187, 'fcname', N'名称', N'单行文字', 2, 0, 0)
INSERT INTO codecollect (pid, code, name, fieldtype, colorder, flag, nullable) VALUES (1187, 'ftype', N'类型', N'选项', 3, -1000, 0)
INSERT INTO codecollect (pid, code, name, fieldtype, colorder, flag, nullable) VALUES (1187, 'flen', N'长度', N'整数', 4, 0, 1)
INSERT INTO codecollect (pid, code, name, fieldtype, colorder, flag, nullable) VALUES (1187, 'fdec', N'小数位', N'整数', 5, 0, 1)
INSERT INTO codecollect (pid, code, name, fieldtype, colorder, flag, nullable) VALUES (1187, 'collectid', N'代码类', N'从代码中选择', 6, -1, 1)
INSERT INTO codecollect (pid, code, name, fieldtype, colorder, flag, nullable) VALUES (1187, 'dispmember', N'显示内容', N'单行文字', 7, 0, 1)
INSERT INTO codecollect (pid, code, name, fieldtype, colorder, flag, nullable) VALUES (1187, 'data', N'选项内容', N'多行文字', 8, 0, 1)
INSERT INTO codecollect (pid, code, name, fieldtype, colorder, flag, nullable) VALUES (1187, 'checkrule', N'校验规则', N'单行文字', 9, 0, 1)
INSERT INTO codecollect (pid, code, name, fieldtype, colorder, flag, nullable) VALUES (1187, 'formula', N'公式', N'单行文字', 10, 0, 1)
INSERT INTO codecollect (pid, code, name, fieldtype, colorder, flag, nullable) VALUES (1187, 'defaultval', N'默认值', N'单行文字', 11, 0, 1)
INSERT INTO codecollect (pid, code, name, fieldtype, colorder, flag, nullable) VALUES (1187, 'nullable', N'可为空', N'复选框', 12, 0, 1)
INSERT INTO codecollect (pid, code, name, fieldtype, colorder, flag, nullable) VALUES (1187, 'funique', N'唯一', N'复选框', 13, 0, 1)
INSERT INTO codecollect (pid, code, name, fieldtype, colorder, flag, nullable) VALUES (1187, 'isstop', N'停用', N'复选框', 14, 0, 1)
INSERT INTO codecollect (pid, code, name, fieldtype, colorder, flag, nullable) VALUES (1187, 'memo', N'说明', N'多行文字', 15, 0, 1)
GO
INSERT INTO codeitem (pid, collectid, code, name, cptr, fullpath, flag) VALUES (0, 1, '01', N'男', 0, NULL, 0)
INSERT INTO codeitem (pid, collectid, code, name, cptr, fullpath, flag) VALUES (0, 1, '02', N'女', 0, NULL, 0)
INSERT INTO codeitem (pid, collectid, code, name, cptr, fullpath, flag) VALUES (0, 1155, '01', N'总公司', 0, NULL, 1)
INSERT INTO codeitem (pid, collectid, code, name, cptr, fullpath, flag) VALUES (3, 1155, '0101', N'人事部', 0, NULL, 1)
INSERT INTO codeitem (pid, collectid, code, name, cptr, fullpath, flag) VALUES (3, 1155, '0102', N'财务部', 0, NULL, 1)
GO
SET IDENTITY_INSERT structitem ON
INSERT INTO structitem (id, pid, fname, fcname, ftype, isstop) VALUES (904, -1, 'A', N'人员', 'unittype', 0)
INSERT INTO structitem (id, pid, fname, fcname, ftype, isstop) VALUES (836, 904, 'A01', N'基本信息', 'table', 0)
INSERT INTO structitem (id, pid, fname, fcname, ftype, isstop) VALUES (837, 904, 'A02', N'工作经历', 'table', 0)
SET IDENTITY_INSERT structitem OFF
INSERT INTO structitem (pid, fname, fcname, ftype, flen, fdec, nullable, funique, isstop) VALUES (836, 'A0101', N'姓名', N'单行文字', 50, 0, 1, 0, 0)
INSERT INTO structitem (pid, fname, fcname, ftype, flen, fdec, data, nullable, funique, isstop) VALUES (836, 'A0102', N'性别', N'选项', 50, 0, N'男
女', 1, 0, 0)
INSERT INTO structitem (pid, fname, fcname, ftype, flen, fdec, nullable, funique, isstop) VALUES (836, 'A0103', N'出生日期', N'日期', 8, 0, 1, 0, 0)
INSERT INTO structitem (pid, fname, fcname, ftype, flen, fdec, collectid, dispmember, nullable, funique, isstop) VALUES (836, 'A0104', N'部门', N'从代码中选择', 4, 0, 1155, 'code;name', 1, 0, 0)
INSERT INTO structitem (pid, fname, fcname, ftype, flen, fdec, nullable, funique, isstop) VALUES (836, 'A0105', N'工资', N'小数', 18, 2, 1, 0, 0)
INSERT INTO structitem (pid, fname, fcname, ftype, flen, fdec, nullable, funique, isstop) VALUES (836, 'A0106', N'工龄', N'整数', 4, 0, 1, 0, 0)
INSERT INTO structitem (pid, fname, fcname, ftype, flen, fdec, nullable, funique, isstop) VALUES (836, 'A0107', N'照片', N'图片', 16, 0, 1, 0, 0)
INSERT INTO structitem (pid, fname, fcname, ftype, flen, fdec, nullable, funique, isstop) VALUES (836, 'A0108', N'简历', N'文档', 16, 0, 1, 0, 0)
INSERT INTO structitem (pid, fname, fcname, ftype, flen, fdec, nullable, funique, isstop) VALUES (836, 'A0109', N'备注', N'多行文字', 16, 0, 1, 0, 0)
INSERT INTO structitem (pid, fname, fcname, ftype, flen, fdec, nullable, funique, isstop) VALUES (836, 'A0110', N'在职', N'复选框', 1, 0, 1, 0, 0)
INSERT INTO structitem (pid, fname, fcname, ftype, flen, fdec, nullable, funique, isstop) VALUES (837, 'A0201', N'工作单位', N'单行文字', 50, 0, 1, 0, 0)
INSERT INTO structitem (pid, fname, fcname, ftype, flen, fdec, nullable, funique, isstop) VALUES (837, 'A0202', N'起始日期', N'日期', 8, 0, 1, 0, 0)
INSERT INTO structitem (pid, fname, fcname, ftype, flen, fdec, nullable, funique, isstop) VALUES (837, 'A0203', N'职务', N'单行文字', 50, 0, 1, 0, 0)
INSERT INTO structitem (pid, fname, fcname, ftype, flen, fdec, nullable, funique, isstop) VALUES (837, 'A0204', N'工资', N'小数', 18, 2, 1, 0, 0)
GO
INSERT INTO conditionopera (opera, cname, strtype, corder) VALUES ('=', N'等于', ',1,2,3,4,5,7,8,9,', 1)
INSERT INTO conditionopera (opera, cname, strtype, corder) VALUES ('<>', N'不等于', ',1,2,3,4,5,7,8,9,', 2)
INSERT INTO conditionopera (opera, cname, strtype, corder) VALUES ('>', N'大于', ',3,4,5,', 3)
INSERT INTO conditionopera (opera, cname, strtype, corder) VALUES ('>=', N'大于等于', ',3,4,5,', 4)
INSERT INTO conditionopera (opera, cname, strtype, corder) VALUES ('<', N'小于', ',3,4,5,', 5)
INSERT INTO conditionopera (opera, cname, strtype, corder) VALUES ('<=', N'小于等于', ',3,4,5,', 6)
INSERT INTO conditionopera (opera, cname, strtype, corder) VALUES (' LIKE ', N'包含', ',1,2,8,', 7)
INSERT INTO conditionopera (opera, cname, strtype, corder) VALUES (' IN ', N'属于', ',3,4,9,', 8)
INSERT INTO conditionopera (opera, cname, strtype, corder) VALUES (' NOT IN ', N'不属于', ',3,4,9,', 9)
INSERT INTO conditionopera (opera, cname, strtype, corder) VALUES (' BETWEEN ', N'介于', ',3,4,5,', 10)
GO
INSERT INTO pconfig (configxml, codeitemstructchanged) VALUES (N'<root><typelist><formulatypelist>字符函数
数字函数
日期函数
自定义函数</formulatypelist><ViewTypeList>人员视图
其他视图</ViewTypeList><ConditionTypeList>常用条件
其他条件</ConditionTypeList><CalcuTypeList>人员统计
其他统计</CalcuTypeList></typelist><param><maxfilesize>1024</maxfilesize><maximagesize>200</maximagesize><showmodelform>False</showmodelform><fldnameeditable>False</fldnameeditable><condformonlyshowviewfields>False</condformonlyshowviewfields></param></root>', 0)
GO
INSERT INTO members (name, pid, warrant) VALUES (N'管理员', '-1', N'<member><warrant><menulist>代码类定义;代码管理;系统结构;视图及参数设置;用户管理;预警设置;数据管理;简单统计;综合统计;导出数据;预警信息;</menulist><viewlist>1;</viewlist><departlist>3;</departlist></warrant></member>')
INSERT INTO members (name, pid, warrant) VALUES ('sa', N'管理员', N'<member><warrant><menulist>代码类定义;代码管理;系统结构;视图及参数设置;用户管理;预警设置;数据管理;简单统计;综合统计;导出数据;预警信息;</menulist><viewlist>1;</viewlist><departlist>3;</departlist></warrant></member>')
GO
INSERT INTO formulas (collect, fname, fmemo, returntype, body) VALUES (N'字符函数', 'left', N'左边的n个字符', N'字符', 'left(,)')
INSERT INTO formulas (collect, fname, fmemo, returntype, body) VALUES (N'数字函数', 'abs', N'绝对值', N'数字', 'abs()')
GO
-- procedures -----------------------------------------------------------------------------------
CREATE PROCEDURE b_getprocedureparam
	@proc_name nvarchar(128)
AS
SELECT c.name, t.name AS type FROM syscolumns c INNER JOIN systypes t ON c.xtype = t.xtype
WHERE c.id = object_id(@proc_name) ORDER BY c.colid
GO
CREATE PROCEDURE b_addcolumn
	@type nvarchar(20), @length int, @decimal int, @table nvarchar(20), @columnname nvarchar(20), @default nvarchar(500), @allownull bit
AS
DECLARE @sqltype nvarchar(30), @sql nvarchar(1000)
IF EXISTS (SELECT name FROM syscolumns WHERE id = object_id(@table) AND name = @columnname)
	RETURN 0
SELECT @sqltype = type FROM b_fieldtype WHERE typecname = @type
IF @sqltype IS NULL
	RETURN -1
IF @sqltype IN ('nvarchar', 'varchar')
	SET @sqltype = @sqltype + '(' + CAST(ISNULL(@length, 50) AS varchar(10)) + ')'
IF @sqltype IN ('numeric', 'decimal')
	SET @sqltype = @sqltype + '(18,' + CAST(ISNULL(@decimal, 2) AS varchar(10)) + ')'
SET @sql = 'ALTER TABLE [' + @table + '] ADD [' + @columnname + '] ' + @sqltype + ' NULL'
EXEC (@sql)
RETURN 0
GO
CREATE PROCEDURE b_dropcolumn
	@table nvarchar(20), @columnname nvarchar(20)
AS
DECLARE @sql nvarchar(1000)
IF EXISTS (SELECT name FROM syscolumns WHERE id = object_id(@table) AND name = @columnname)
BEGIN
	SET @sql = 'ALTER TABLE [' + @table + '] DROP COLUMN [' + @columnname + ']'
	EXEC (@sql)
END
RETURN 0
GO
CREATE PROCEDURE b_unusedcolumns
	@pid int
AS
SELECT c.name AS code,
	ISNULL((SELECT MAX(f.fieldtype) FROM codecollect f WHERE f.pid > 0 AND f.code = c.name),
		(SELECT MIN(b.typecname) FROM b_fieldtype b WHERE b.type = t.name)) AS type,
	c.length, c.scale AS [decimal]
FROM syscolumns c INNER JOIN systypes t ON c.xtype = t.xtype
WHERE c.id = object_id('codeitem')
	AND c.name NOT IN ('id', 'pid', 'collectid', 'cptr', 'fullpath')
	AND c.name NOT IN (SELECT code FROM codecollect WHERE pid = @pid)
ORDER BY c.colid
GO
CREATE PROCEDURE b_codecollect_selectall
AS
SELECT id, pid, code, name, fieldtype, length, cdecimal, cdefault, allownull, nullable, istree, listitem, colorder, flag, defaultval
FROM codecollect ORDER BY colorder
GO
CREATE PROCEDURE b_codecollect_insert
	@pid int, @code nvarchar(20), @name nvarchar(50), @fieldtype nvarchar(20), @length int, @cdecimal int, @cdefault nvarchar(100),
	@allownull bit, @nullable bit, @istree bit, @listitem ntext, @colorder int, @flag int, @defaultval nvarchar(100)
AS
INSERT INTO codecollect (pid, code, name, fieldtype, length, cdecimal, cdefault, allownull, nullable, istree, listitem, colorder, flag, defaultval)
VALUES (@pid, @code, @name, @fieldtype, @length, @cdecimal, @cdefault, @allownull, @nullable, @istree, @listitem, @colorder, @flag, @defaultval)
SELECT id, pid, code, name, fieldtype, length, cdecimal, cdefault, allownull, nullable, istree, listitem, colorder, flag, defaultval
FROM codecollect WHERE id = @@IDENTITY
IF @pid > 0
BEGIN
	EXEC b_addcolumn @fieldtype, @length, @cdecimal, 'codeitem', @code, @cdefault, 1
	UPDATE pconfig SET codeitemstructchanged = 1
END
GO
CREATE PROCEDURE b_codecollect_update
	@id int, @pid int, @code nvarchar(20), @name nvarchar(50), @fieldtype nvarchar(20), @length int, @cdecimal int, @cdefault nvarchar(100),
	@allownull bit, @nullable bit, @istree bit, @listitem ntext, @colorder int, @flag int, @defaultval nvarchar(100)
AS
DECLARE @sqltype nvarchar(30), @sql nvarchar(1000)
UPDATE codecollect SET pid = @pid, code = @code, name = @name, fieldtype = @fieldtype, length = @length, cdecimal = @cdecimal,
	cdefault = @cdefault, allownull = @allownull, nullable = @nullable, istree = @istree, listitem = @listitem, colorder = @colorder,
	flag = @flag, defaultval = @defaultval
WHERE id = @id
IF @pid > 0
BEGIN
	IF EXISTS (SELECT name FROM syscolumns WHERE id = object_id('codeitem') AND name = @code)
	BEGIN
		SELECT @sqltype = type FROM b_fieldtype WHERE typecname = @fieldtype
		IF @sqltype IN ('nvarchar', 'varchar')
			SET @sqltype = @sqltype + '(' + CAST(ISNULL(@length, 50) AS varchar(10)) + ')'
		IF @sqltype IN ('numeric', 'decimal')
			SET @sqltype = @sqltype + '(18,' + CAST(ISNULL(@cdecimal, 2) AS varchar(10)) + ')'
		SET @sql = 'ALTER TABLE [codeitem] ALTER COLUMN [' + @code + '] ' + @sqltype + ' NULL'
		EXEC (@sql)
	END
	ELSE
		EXEC b_addcolumn @fieldtype, @length, @cdecimal, 'codeitem', @code, @cdefault, 1
	UPDATE pconfig SET codeitemstructchanged = 1
END
GO
CREATE PROCEDURE b_codecollect_delete
	@id int
AS
DECLARE @pid int, @code nvarchar(20)
SELECT @pid = pid, @code = code FROM codecollect WHERE id = @id
DELETE codecollect WHERE id = @id
IF @pid > 0 AND @code NOT IN ('id', 'pid', 'collectid', 'code', 'name', 'cptr', 'fullpath', 'flag')
	AND NOT EXISTS (SELECT id FROM codecollect WHERE pid > 0 AND code = @code)
BEGIN
	EXEC b_dropcolumn 'codeitem', @code
	UPDATE pconfig SET codeitemstructchanged = 1
END
GO
CREATE PROCEDURE UpdateUdFunction
AS
DELETE formulas WHERE collect = N'自定义函数' AND fname NOT IN (SELECT name FROM sysobjects WHERE type = 'FN')
INSERT formulas (collect, fname, fmemo, returntype, body)
SELECT N'自定义函数', name, '', N'字符', 'dbo.' + name + '()' FROM sysobjects
WHERE type = 'FN' AND name NOT IN (SELECT fname FROM formulas WHERE collect = N'自定义函数')
GO
CREATE FUNCTION dbo.GETCODENAME (@id int)
RETURNS nvarchar(100)
AS
BEGIN
	RETURN (SELECT name FROM codeitem WHERE id = @id)
END
GO
