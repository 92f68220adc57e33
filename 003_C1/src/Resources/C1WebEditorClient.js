// Client classes of the editor controls in their plainest working form: each keeps the
// properties its server descriptor sends; the spell checker sends "CheckText|<text>" through
// the page callback and keeps the errors the server answers with.
Type.registerNamespace('C1.JS.WebEditor');

C1.JS.WebEditor.UIElement = function (element) {
    C1.JS.WebEditor.UIElement.initializeBase(this, [element]);
};
C1.JS.WebEditor.UIElement.prototype = {};
(function (names) {
    var proto = C1.JS.WebEditor.UIElement.prototype;
    for (var i = 0; i < names.length; i++) {
        (function (name) {
            proto['get_' + name] = function () { return this['_' + name]; };
            proto['set_' + name] = function (value) { this['_' + name] = value; };
        })(names[i]);
    }
})(['ajaxRequestImageUrl', 'allowMove', 'allowResize', 'blankImageUrl', 'captionButtons', 'captionControlsSet',
    'captionStyle', 'children', 'childrenAlign', 'clientStateFieldClientID', 'commandName', 'contentStyle',
    'contentUrl', 'controlBox', 'cssClass', 'cssClassDisabled', 'cssClassHot', 'cssClassPressed', 'cssClassToggled',
    'dialogBorder', 'displayVisible', 'dockStyle', 'dragable', 'dropContainer', 'dropGroup', 'enabled', 'floatable',
    'height', 'hint', 'hitTestable', 'imageUrl', 'inactiveCssClass', 'isToggled', 'left', 'minimizeZoneElementId',
    'orientation', 'positionState', 'showOnLoad', 'spacing', 'startPosition', 'startX', 'startY', 'text',
    'textControlClientId', 'top', 'transparent', 'visible', 'webDialogId', 'width']);
C1.JS.WebEditor.UIElement.registerClass('C1.JS.WebEditor.UIElement', Sys.UI.Control);

(function (names) {
    for (var i = 0; i < names.length; i++) {
        var type = C1.JS.WebEditor[names[i]] = function (element) {
            arguments.callee.initializeBase(this, [element]);
        };
        type.registerClass('C1.JS.WebEditor.' + names[i], C1.JS.WebEditor.UIElement);
    }
})(['C1WebDialog', 'C1WebSpellChecker', 'Canvas', 'DockPanel', 'FlowPanel', 'StackPanel', 'TextUIElement',
    'TextInputElement', 'ButtonElement', 'ContentElement']);

C1.JS.WebEditor.C1WebSpellChecker.prototype.checkText = function (text) {
    this._callbackValue = 'CheckText|' + encodeURIComponent(text);
    window['DoClientCallBack' + this.get_id()]();
};
C1.JS.WebEditor.C1WebSpellChecker.prototype.getCallbackValueForServer = function () {
    return this._callbackValue;
};
C1.JS.WebEditor.C1WebSpellChecker.prototype.onCallbackComplete = function (result) {
    this.errors = eval(result);
};
C1.JS.WebEditor.C1WebSpellChecker.prototype.onCallbackError = function (message) {
    this.errors = [{ type_name: 'error', message: message }];
};

if (typeof (Sys) !== 'undefined') Sys.Application.notifyScriptLoaded();
