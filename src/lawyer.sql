-- lawyer.sql: SQLite schema and seed rows of the lawyer case-management program's local database (lawyer.mdb).

CREATE TABLE [案件信息] (
    [_Identify] INTEGER PRIMARY KEY AUTOINCREMENT,
    [案号] TEXT,
    [案件名称] TEXT,
    [案件类型] TEXT,
    [扩展1] TEXT,
    [案件来源] TEXT,
    [当事人] TEXT,
    [受理日期] DATETIME,
    [当事人电话] TEXT,
    [对方当事人] TEXT,
    [代理阶段] TEXT,
    [诉讼请求] TEXT,
    [标的额] REAL,
    [诉讼利息] REAL,
    [贷款种类] TEXT,
    [受理机关] TEXT,
    [立案时间] DATETIME,
    [法官] TEXT,
    [扩展2] TEXT,
    [开庭时间] DATETIME,
    [扩展3] TEXT,
    [结案日期] DATETIME,
    [当事人住址] TEXT,
    [备注] TEXT,
    [贷款逾期天数] INTEGER,
    [诉讼费收取] TEXT,
    [诉讼费金额] REAL,
    [公告费] REAL,
    [补交诉讼费] REAL,
    [案件结果] TEXT,
    [撤诉原因] TEXT,
    [约申请执行时间] DATETIME,
    [退诉讼费金额] REAL,
    [退公告费金额] REAL,
    [执行立案时间] DATETIME,
    [执行标的] REAL,
    [执行利息] REAL,
    [收回公告费] REAL,
    [收回诉讼费] REAL,
    [结案原因] TEXT,
    [剩余金额] REAL,
    [利息] REAL,
    [法院执行情况] TEXT,
    [其他费用] REAL,
    [费用名称] TEXT,
    [执行案号] TEXT,
    [执行法官] TEXT,
    [执行法官电话] TEXT,
    [案由分类] TEXT,
    [诉讼地位] TEXT,
    [举证期限日] DATETIME,
    [判决送达时间] DATETIME,
    [裁定送达时间] DATETIME,
    [管辖权截止日] DATETIME,
    [查封截止日] DATETIME,
    [冻结截止日] DATETIME,
    [扣押截止日] DATETIME,
    [诉讼标的合计] REAL,
    [执行标的合计] REAL,
    [收回案件款合计] REAL,
    [客户挽回损失] REAL,
    [代理费] REAL,
    [扣除税费] REAL
);

CREATE TABLE [案件进展] (
    [_Identify] INTEGER PRIMARY KEY AUTOINCREMENT,
    [案件ID] INTEGER,
    [案件进展] TEXT,
    [待办] BOOLEAN,
    [完成] BOOLEAN,
    [计划开始时间] DATETIME,
    [计划完成时间] DATETIME,
    [完成时间] DATETIME,
    [备注] TEXT
);

CREATE TABLE [收回案件款] (
    [_Identify] INTEGER PRIMARY KEY AUTOINCREMENT,
    [案件ID] INTEGER,
    [收回日期] DATETIME,
    [执行收回人] TEXT,
    [收回本金] REAL,
    [收回利息] REAL,
    [备注] TEXT
);

CREATE TABLE [对方当事人] (
    [_Identify] INTEGER PRIMARY KEY AUTOINCREMENT,
    [案件ID] INTEGER,
    [名称] TEXT,
    [类型] TEXT,
    [电话] TEXT,
    [地址] TEXT
);

CREATE TABLE [案例法规库] (
    [_Identify] INTEGER PRIMARY KEY AUTOINCREMENT,
    [案件ID] INTEGER,
    [主题] TEXT,
    [关键词1] TEXT,
    [关键词2] TEXT,
    [关键词3] TEXT,
    [类型] TEXT,
    [分类] TEXT,
    [内容] TEXT
);

CREATE TABLE [法规库分类] (
    [_Identify] INTEGER PRIMARY KEY AUTOINCREMENT,
    [上级] TEXT,
    [名称] TEXT
);

CREATE TABLE [案由分类] (
    [_Identify] INTEGER PRIMARY KEY AUTOINCREMENT,
    [一级] TEXT,
    [二级] TEXT,
    [三级] TEXT,
    [四级] TEXT
);

CREATE TABLE [受理机关] (
    [_Identify] INTEGER PRIMARY KEY AUTOINCREMENT,
    [名称] TEXT,
    [地址] TEXT,
    [电话] TEXT
);

CREATE TABLE [保全信息] (
    [_Identify] INTEGER PRIMARY KEY AUTOINCREMENT,
    [案件名称] TEXT,
    [保全类型] TEXT,
    [保全财产] TEXT,
    [保全金额] REAL,
    [保全日期] DATETIME,
    [截止日期] DATETIME,
    [备注] TEXT
);

CREATE TABLE [工作流程模板] (
    [_Identify] INTEGER PRIMARY KEY AUTOINCREMENT,
    [模板名称] TEXT
);

CREATE TABLE [模板明细] (
    [_Identify] INTEGER PRIMARY KEY AUTOINCREMENT,
    [模板ID] INTEGER,
    [流程节点] TEXT,
    [备注] TEXT
);

CREATE TABLE [顾问单位] (
    [_Identify] INTEGER PRIMARY KEY AUTOINCREMENT,
    [单位名称] TEXT,
    [联系人] TEXT,
    [联系电话] TEXT,
    [顾问费] REAL,
    [备注] TEXT
);

CREATE TABLE [工作记录] (
    [_Identify] INTEGER PRIMARY KEY AUTOINCREMENT,
    [单位ID] INTEGER,
    [事务类型] TEXT,
    [工作内容] TEXT,
    [开始时间] DATETIME,
    [结束时间] DATETIME,
    [工作时长] REAL,
    [收费金额] REAL
);

CREATE TABLE [贷款案件] (
    [_Identify] INTEGER PRIMARY KEY AUTOINCREMENT,
    [单位ID] INTEGER,
    [贷款方] TEXT,
    [案件名称] TEXT,
    [贷款金额] REAL,
    [备注] TEXT
);

CREATE TABLE [人损赔偿] (
    [_Identify] INTEGER PRIMARY KEY AUTOINCREMENT,
    [受害人] TEXT,
    [年龄] INTEGER,
    [户籍] TEXT,
    [伤残等级] INTEGER,
    [医疗费] REAL,
    [误工起始日] DATETIME,
    [误工截止日] DATETIME,
    [误工天数] INTEGER,
    [日工资] REAL,
    [误工费] REAL,
    [护理起始日] DATETIME,
    [护理截止日] DATETIME,
    [护理天数] INTEGER,
    [护理费] REAL,
    [住院天数] INTEGER,
    [住院伙食补助费] REAL,
    [营养费] REAL,
    [交通费] REAL,
    [残疾赔偿金] REAL,
    [被扶养人生活费] REAL,
    [精神损害抚慰金] REAL,
    [赔偿总额] REAL,
    [备注] TEXT
);

CREATE TABLE [被抚养人] (
    [_Identify] INTEGER PRIMARY KEY AUTOINCREMENT,
    [人损赔偿ID] INTEGER,
    [姓名] TEXT,
    [年龄] INTEGER,
    [抚养年限] INTEGER,
    [抚养人数] INTEGER
);

CREATE TABLE [伤残指数] (
    [_Identify] INTEGER PRIMARY KEY AUTOINCREMENT,
    [伤残等级] INTEGER,
    [赔偿指数] REAL
);

CREATE TABLE [工伤参数] (
    [_Identify] INTEGER PRIMARY KEY AUTOINCREMENT,
    [伤残等级] INTEGER,
    [伤残补助金月数] INTEGER,
    [伤残津贴比例] REAL
);

CREATE TABLE [计算参数] (
    [_Identify] INTEGER PRIMARY KEY AUTOINCREMENT,
    [省份] TEXT,
    [城市] TEXT,
    [年度] TEXT,
    [全国城镇收入] REAL,
    [全国农村收入] REAL,
    [当地城镇收入] REAL,
    [当地农村收入] REAL,
    [当地平均工资] REAL,
    [城镇消费支出] REAL,
    [农村消费支出] REAL
);

CREATE TABLE [利率表] (
    [_Identify] INTEGER PRIMARY KEY AUTOINCREMENT,
    [调整日期] DATETIME,
    [截止日期] DATETIME,
    [六月内] REAL,
    [六月至一年] REAL,
    [一年至三年] REAL,
    [三年至五年] REAL,
    [五年以上] REAL
);

CREATE TABLE [提醒] (
    [_Identify] INTEGER PRIMARY KEY AUTOINCREMENT,
    [案件名称] TEXT,
    [提醒事项] TEXT
);

CREATE TABLE [用户] (
    [_Identify] INTEGER PRIMARY KEY AUTOINCREMENT,
    [用户名] TEXT,
    [密码] TEXT,
    [email] TEXT,
    [cid] TEXT,
    [reg] BOOLEAN,
    [rtype] TEXT,
    [rcode] TEXT,
    [uid] TEXT
);

CREATE TABLE [手机提醒] (
    [_Identify] INTEGER PRIMARY KEY AUTOINCREMENT,
    [邮箱] TEXT,
    [开启] BOOLEAN
);

INSERT INTO [用户] ([用户名], [密码], [email], [cid], [reg], [rtype], [rcode], [uid]) VALUES ('律师', NULL, NULL, NULL, 0, NULL, NULL, NULL);
INSERT INTO [手机提醒] ([邮箱], [开启]) VALUES ('', 0);
INSERT INTO [案由分类] ([一级], [二级], [三级], [四级]) VALUES ('民事', '合同纠纷', '借款合同纠纷', '金融借款合同纠纷');
INSERT INTO [案由分类] ([一级], [二级], [三级], [四级]) VALUES ('民事', '合同纠纷', '借款合同纠纷', '民间借贷纠纷');
INSERT INTO [案由分类] ([一级], [二级], [三级], [四级]) VALUES ('民事', '合同纠纷', '买卖合同纠纷', '分期付款买卖合同纠纷');
INSERT INTO [案由分类] ([一级], [二级], [三级], [四级]) VALUES ('民事', '侵权责任纠纷', '机动车交通事故责任纠纷', '机动车交通事故责任纠纷');
INSERT INTO [案由分类] ([一级], [二级], [三级], [四级]) VALUES ('刑事', '侵犯财产罪', '诈骗罪', '诈骗罪');
